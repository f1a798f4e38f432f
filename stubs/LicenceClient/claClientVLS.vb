' Stand-in for the licence-server ("VLS") client that the licence module reaches as
' claBag.Licence.ClientVLS. No licence server exists for this program: every request for a
' session is refused, so no session is ever open.
Namespace LicenceClient

    Public Class claClientVLS

#Region "Déclarations"

        Private _strServeur As String
        Private _strPoste As String
        Private _strMessage As String = String.Empty

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' p_strServeur is the licence server the client would ask, p_strPoste the workstation it
        ''' would ask for.
        ''' </summary>
        Public Sub New(ByVal p_strServeur As String, ByVal p_strPoste As String)
            _strServeur = If(p_strServeur, String.Empty)
            _strPoste = If(p_strPoste, String.Empty)
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Why the last request was refused (empty before any request).
        ''' </summary>
        Public ReadOnly Property Message As String
            Get
                Return _strMessage
            End Get
        End Property

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Asks the licence server for a session for this workstation. Always refused: no
        ''' licence server is reachable, so the session stays closed and Message tells why.
        ''' </summary>
        Public Function Ouvrir_Session() As Boolean
            If _strServeur.Trim.Length = 0 Then
                _strMessage = "Aucun serveur de licences n'est configuré : session refusée."
            Else
                _strMessage = String.Format("Le serveur de licences '{0}' a refusé la session du poste '{1}'.", _strServeur, _strPoste)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Ends the session with the licence server: none is ever opened, so there is nothing to end.
        ''' </summary>
        Public Sub Arreter_Session()
        End Sub

#End Region

    End Class

End Namespace
