' Enumérations des contrôles de saisie (VSTextBox, VSUniteTextBox, VSDateTimeBox).
' Chaque énumération a ses valeurs réelles ; les autres noms que les appelants emploient sont des
' alias de la valeur qu'ils désignent.

#Region "eTextBoxDataType"

''' <summary>
''' Type de la valeur saisie dans un VSTextBox.
''' </summary>
Public Enum eTextBoxDataType
    ''' <summary>Texte libre (valeur par défaut).</summary>
    Texte = 0
    ''' <summary>Nombre décimal, avec DecimalDigits décimales.</summary>
    Numerique = 1
    ''' <summary>Nombre entier.</summary>
    Entier = 2

    ' Alias (frmSaisieCadence lit ses boîtes TypeNumerique comme des entiers)
    Numeric = Numerique
    VSC_TPI_NUMMERIQUE = Numerique
    TypeNumerique = Entier
    tTextboxDataLng = Entier
    VSDATATYPE_INTEGER = Entier
    [Integer] = Entier
    JustInteger = Entier
    TEXT_TYPE_INTEGER = Entier
    TimeSpan = Entier
    tdtLongValue = Entier
    Int = Entier
    Int16 = Entier
    vsInteger = Entier
    TypeEntier = Entier
End Enum

#End Region

#Region "eTextBoxZero"

''' <summary>
''' Traitement de la valeur zéro dans une boîte numérique.
''' </summary>
Public Enum eTextBoxZero
    ''' <summary>Zéro est accepté et affiché ; une saisie vide vaut 0 et s'affiche "0".</summary>
    Affiche = 0
    ''' <summary>Zéro est accepté et affiché vide ; une saisie vide vaut 0.</summary>
    ZeroEmpty = 1
    ''' <summary>Zéro (et la saisie vide) est refusé.</summary>
    VSZERO_INTERDIT = 2

    ' Alias
    Zero = Affiche
    AcceptZero = Affiche
    ShowZero = Affiche
    Affiche_Zero = Affiche
    Display = Affiche
    ZeroSignificant = Affiche
    VSC_VALEUR_0 = Affiche
    Text_Z = Affiche
    Entiers = Affiche
    valeur_min_time = Affiche
    FirstCharacter = Affiche
    Hide = ZeroEmpty
    [Empty] = ZeroEmpty
    Zerovide = ZeroEmpty
    NonAffiche = ZeroEmpty
    Vide = ZeroEmpty
    BlankIsZero = ZeroEmpty
    Pas_de_valeur = ZeroEmpty
    EXIST_AND_NOT_ZERO = VSZERO_INTERDIT
    TEXTB_ZERO_INVALID = VSZERO_INTERDIT
    Bloque = VSZERO_INTERDIT
    vsDenied = VSZERO_INTERDIT
End Enum

#End Region

#Region "eDateTimeBoxDataType"

''' <summary>
''' Partie de la date saisie dans un VSDateTimeBox.
''' </summary>
Public Enum eDateTimeBoxDataType
    ''' <summary>Date seule (valeur par défaut).</summary>
    [Date] = 0
    ''' <summary>Date et heure (heures, minutes).</summary>
    DateHeure = 1
    ''' <summary>Heure seule (heures, minutes) ; la date reste celle de BoxDate.</summary>
    Heure = 2

    ' Alias
    DateTime = DateHeure
    DateHeureSaisieMois = DateHeure
    eDateAvecHeure = DateHeure
    DATE_HEURE = DateHeure
    DATETIMEB_TYPE_DATETIME = DateHeure
    DMYHM = DateHeure
    DateAndTime = DateHeure
    DateHourMinute = DateHeure
    HourMinute = Heure
    Time = Heure
    DTB_Heure = Heure
End Enum

#End Region

#Region "eUniteBoxDataType"

''' <summary>
''' Type de la valeur saisie dans un VSUniteTextBox.
''' </summary>
Public Enum eUniteBoxDataType
    ''' <summary>Durée en minutes, affichée en heures:minutes (valeur par défaut).</summary>
    Duree = 0
    ''' <summary>Nombre entier.</summary>
    Entier = 1
    ''' <summary>Nombre décimal, avec DecimalDigits décimales.</summary>
    [Decimal] = 2
    ''' <summary>Texte libre.</summary>
    Texte = 3

    ' Alias
    Heures_Minutes_Secondes = Duree
    TexteNumérique = Duree
    Uint = Duree
    Numerique = Duree
    TIME = Duree
    DurationBox = Duree
    eDuree = Duree
    HOUR = Duree
    umSup0 = Duree
    i_Entier = Entier
    IntegerBox = Entier
    eInteger = Entier
    VBTYPE_LONG = Entier
    NumériqueEntier = Entier
    NUMERIC = Entier
    VSC_UTPI_NUMMERIQUE = Entier
    BOX_TYPE_NUMERIC = Entier
    VSUNITEBOXDATATYPE_DECIMAL = [Decimal]
    Haute_Precision = [Decimal]
    TEXT = Texte
End Enum

#End Region
