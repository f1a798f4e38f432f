''' <summary>
''' Holds one numbered warning message with its ordered list of choices, each pairing a text with
''' the DialogResult it returns. AddOption appends to two parallel lists in step, so index i in
''' Options and in Retour always describe the same choice. Set Message before adding options,
''' because each option copies the message number at the moment it is added.
''' </summary>
Public Class claMessageOption

#Region "Déclarations"
    Private _intMessage As Integer
    Private _tabOptions As New List(Of DirectPlanning.WinLayer.sOptionsAvert)
    Private _tabOptionsRetour As New List(Of System.Windows.Forms.DialogResult)
    Private _shtOrdre As Short
    ''' <summary>
    ''' Starts at -1 until a caller sets Option_Defaut.
    ''' </summary>
    Private _shtNumOptionDefaut As Short = -1
#End Region

#Region "Propriétés"
    Public Property Message() As Integer
        Get
            Return _intMessage
        End Get
        Set(ByVal Value As Integer)
            _intMessage = Value
        End Set
    End Property
    Public Property Ordre() As Short
        Get
            Return _shtOrdre
        End Get
        Set(ByVal intOrdre As Short)
            _shtOrdre = intOrdre
        End Set
    End Property
    Public ReadOnly Property Nb_Options() As Short
        Get
            Return CType(_tabOptions.Count, Short)
        End Get
    End Property
    Default Public ReadOnly Property Options(ByVal p_intNum As Integer) As sOptionsAvert
        Get
            ' An index at or past the count falls through and returns the structure's default
            ' value instead of throwing.
            If p_intNum < _tabOptions.Count Then
                Return _tabOptions.Item(p_intNum)
            End If
        End Get
    End Property
    ReadOnly Property Retour(ByVal p_intNum As Integer) As String
        Get
            If p_intNum < _tabOptions.Count Then
                ' The DialogResult is converted to String on return.
                Return _tabOptionsRetour.Item(p_intNum)
            End If

            Return String.Empty
        End Get
    End Property
    Public Property Option_Defaut() As Short
        Get
            Return _shtNumOptionDefaut
        End Get
        Set(ByVal intNumOptionDefaut As Short)
            _shtNumOptionDefaut = intNumOptionDefaut
        End Set
    End Property
#End Region


#Region "Créateurs"

    Sub New()

    End Sub

#End Region
    Public Sub AddOption(ByVal p_strMessage As String, ByVal p_strRetour As System.Windows.Forms.DialogResult)
        Dim Avertissement As sOptionsAvert
        Avertissement.strMessage = p_strMessage
        ' Copied now, so changing Message later leaves options already added unchanged.
        Avertissement.intNumMessage = _intMessage
        Avertissement.dlgRetour = p_strRetour
        _tabOptions.Add(Avertissement)
        _tabOptionsRetour.Add(p_strRetour)
    End Sub
End Class
