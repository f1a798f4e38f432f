Imports System.Xml

Partial Public Class claOraAdapter

#Region "Proxys"
    ''' <summary>Trim of a text.</summary>
    Friend Shared Function f_Sans_Blancs(Of T)(ByVal p_oTexte As T, ByVal i As Integer, ByVal c As Char) As String
        ' The value is boxed with CObj before CStr, so any T converts by the late-bound rules: 12
        ' gives "12", and a type CStr cannot convert throws InvalidCastException. A Nothing input
        ' ends as an empty string after Trim. Arguments i and c are not read.
        Return Trim(CStr(CObj(p_oTexte)))
    End Function

    ''' <summary>Enumerator of a node list (XmlNodeList.GetEnumerator).</summary>
    Friend Shared Function f_Enumerateur(Of T As XmlNodeList)(ByVal p_oListe As T, ByVal i As Integer, ByVal j As Integer) As IEnumerator
        ' The constraint lets the call bind straight to XmlNodeList.GetEnumerator. Arguments i and
        ' j are not read, and the enumerator walks the very list the caller passed.
        Return p_oListe.GetEnumerator()
    End Function
#End Region

#Region "Noms"
    ''' <summary>A name as a parameter or column takes it: without its surrounding blanks.</summary>
    Friend Shared Function Delimite(ByVal p_strNom As String) As String
        ' Unlike stSQL.cFix, the case is kept: " Name " gives "Name". A Nothing name gives an
        ' empty string, since Trim treats it as empty.
        Return Trim(p_strNom)
    End Function
#End Region

#Region "Constantes masquées"
    ' The values of these renamed constants are hidden: none is filled in, reaching one throws.

    Private Shared ReadOnly Property CellarText() As String
        Get
            ' Nothing is cached, so every read throws again. The message carries the qualified
            ' name "claOraAdapter.CellarText", which shows which member a failing path reached.
            Throw New claTexteMasqueException("claOraAdapter.CellarText")
        End Get
    End Property

    Private Shared ReadOnly Property Bank() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Bank")
        End Get
    End Property

    Private Shared ReadOnly Property Savings() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Savings")
        End Get
    End Property

    Private Shared ReadOnly Property Lesson() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Lesson")
        End Get
    End Property

    Private Shared ReadOnly Property Division() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Division")
        End Get
    End Property

    Private Shared ReadOnly Property PlayBack() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.PlayBack")
        End Get
    End Property

    ''' <summary>
    ''' The members all follow one pattern, and only the string in the message differs. Renaming a
    ''' property therefore means editing its message as well.
    ''' </summary>
    Private Shared ReadOnly Property MBT() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.MBT")
        End Get
    End Property

    Private Shared ReadOnly Property Condyle() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Condyle")
        End Get
    End Property

    Private Shared ReadOnly Property Camelot() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Camelot")
        End Get
    End Property

    Private Shared ReadOnly Property Fundamental() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Fundamental")
        End Get
    End Property

    Private Shared ReadOnly Property Banshee() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Banshee")
        End Get
    End Property

    Private Shared ReadOnly Property Standish() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Standish")
        End Get
    End Property

    Private Shared ReadOnly Property Method() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Method")
        End Get
    End Property

    Private Shared ReadOnly Property NotWar() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.NotWar")
        End Get
    End Property

    Private Shared ReadOnly Property FloridaIneptex() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.FloridaIneptex")
        End Get
    End Property

    Private Shared ReadOnly Property Kaplan() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Kaplan")
        End Get
    End Property

    Private Shared ReadOnly Property Bryant() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Bryant")
        End Get
    End Property

    Private Shared ReadOnly Property FlamePurple() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.FlamePurple")
        End Get
    End Property

    Private Shared ReadOnly Property Curve() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.Curve")
        End Get
    End Property

    ''' <summary>
    ''' Callers that catch InvalidOperationException also catch this one, because
    ''' claTexteMasqueException derives from it.
    ''' </summary>
    Private Shared ReadOnly Property PlayLower() As String
        Get
            Throw New claTexteMasqueException("claOraAdapter.PlayLower")
        End Get
    End Property

    ''' <summary>
    ''' This is a private nested holder, so its Friend members are still reachable only from inside
    ''' claOraAdapter. Their messages add the extra level, as in
    ''' "claOraAdapter.SlateQuality.Hardship".
    ''' </summary>
    Private NotInheritable Class SlateQuality

        Friend Shared ReadOnly Property Hardship() As String
            Get
                Throw New claTexteMasqueException("claOraAdapter.SlateQuality.Hardship")
            End Get
        End Property

        Friend Shared ReadOnly Property Maglev() As String
            Get
                Throw New claTexteMasqueException("claOraAdapter.SlateQuality.Maglev")
            End Get
        End Property

        Friend Shared ReadOnly Property Procyonidae() As String
            Get
                Throw New claTexteMasqueException("claOraAdapter.SlateQuality.Procyonidae")
            End Get
        End Property

        Friend Shared ReadOnly Property Millionfold() As String
            Get
                ' Like its siblings, this property is declared as String but never returns one.
                Throw New claTexteMasqueException("claOraAdapter.SlateQuality.Millionfold")
            End Get
        End Property
    End Class
#End Region

End Class
