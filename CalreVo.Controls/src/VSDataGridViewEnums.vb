''' <summary>
''' Enums of the VSDataGridView family. Each enum is defined once; the other spellings the callers
''' use are aliases of the value they mean.
''' </summary>

#Region "eDataGridViewTypeSelection"

''' <summary>
''' Kind of the current selection of a grid (cells, whole rows or whole columns), also used as the
''' kind of a copy. Weeks, WeeksByCalendar and Calendar are the copy kinds of the calendar forms,
''' which compare them with the selection they were copied from: rows (weeks or dates), cells,
''' columns (a whole calendar).
''' </summary>
Public Enum eDataGridViewTypeSelection
    None = 0
    Cells = 1
    Rows = 2
    Columns = 3

    ' Alias
    Weeks = Rows
    WeeksByCalendar = Cells
    Calendar = Columns
    NoSelection = None
    VsDataGridSelectionNone = None
    Cell = Cells
    Cellules = Cells
    Cellule = Cells
    Range = Cells
    VsDataGridSelectionCell = Cells
    Row = Rows
    Lignes = Rows
    Ligne = Rows
    LignesComplete = Rows
    VsDataGridSelectionRow = Rows
    Column = Columns
    Colonnes = Columns
    Colonne = Columns
    VsDataGridSelectionColumn = Columns
End Enum

#End Region

#Region "eDataGridViewTypeSaisie"

''' <summary>
''' How a column of a VSDataGridView is edited: a text cell, no editing, or a drop-down list of the
''' column's items (code, label and image).
''' </summary>
Public Enum eDataGridViewTypeSaisie
    Standard = 0
    lecture_seule = 1
    Expert_Liste = 2

    ' Alias
    Aucune = Standard
    Manuel = Standard
    CelluleTexte = Standard
    TypeSaisie1A = Expert_Liste
    ComboBoxDropDownImage = Expert_Liste
End Enum

#End Region

#Region "eTextBoxColumnType"

''' <summary>
''' Type of the values of a grid column; it chooses the format, the alignment, the export type and
''' the check box drawing of booleans.
''' </summary>
Public Enum eTextBoxColumnType
    Texte = 0
    Entier = 1
    Numeric = 2
    [Date] = 3
    Date_Time = 4
    ColumnTime = 5
    ColBool = 6

    ' Alias
    tctSimpleText = Texte
    Char_Alphanumeric = Texte
    TEXT_STR = Texte
    ColumnString = Texte
    Cell = Texte
    ColInt = Entier
    ColumnInteger = Entier
    TEXT_LONG = Entier
    tctLongValue = Entier
    tctINTEGER = Entier
    Char_Numerique = Entier
    ColumnCode = Entier
    ColumnNbr = Numeric
    Number = Numeric
    ColDate = [Date]
    tctDate = [Date]
    TEXT_DATE = [Date]
    ColumnDate = [Date]
    TEXT_BOOLEAN = ColBool
    CaseACocher = ColBool
    ColumnList = ColBool
End Enum

#End Region

#Region "Couleur de fond"

''' <summary>
''' Where the back colour of a cell comes from: the column's own style, or one colour read from the
''' row related to the bound row (BackGroundColorRelationReference, BackgroundColorFieldReference).
''' </summary>
Public Enum VSDataGridViewBackGroundColorType
    BlcAucune = 0
    BlcOneColor = 1
End Enum

''' <summary>
''' What the related colour paints: the cell of the column.
''' </summary>
Public Enum VSDataGridViewBackGroundColorReference
    BlcCellule = 0
End Enum

#End Region

#Region "VSDataGridViewImageTextCellType"

''' <summary>
''' What a VsDataGridViewTextImageCell draws: the image only, the image then the text, or the text
''' then the image.
''' </summary>
Public Enum VSDataGridViewImageTextCellType
    Image = 0
    ImageText = 1
    TextImage = 2
End Enum

#End Region
