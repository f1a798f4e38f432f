Public Enum eDataEngine
    SQLServer
    ''' <summary>
    ''' Pinned to 3, so Informix and MySQL become 4 and 5.
    ''' </summary>
    Oracle = 3
    Informix
    MySQL
End Enum

Public Enum eDataType
    [String]
    [Date]
    [Boolean]
    Tinyint
    Smallint
    [Integer]
    Bigint
    [Decimal]
    [Double]
    [Text]
    Binary
    Time
    ''' <summary>
    ''' Set to -1, leaving String through Time numbered 0 to 11.
    ''' </summary>
    edtNone = -1
End Enum

Public Enum eDataContext
    None
    PrileZa
    VoluPack
End Enum
