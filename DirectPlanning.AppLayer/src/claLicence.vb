Namespace DirectPlanning

    ''' <summary>
    ''' Mode d'accès accordé par la licence du poste.
    ''' </summary>
    Public Enum eModeAccesLicence
        ' Aucune licence : ni import ni enregistrement
        Aucun = 0
        ModeImportEnregistrerSous = 1
    End Enum

    ''' <summary>
    ''' Module de licence du poste (claBag.Licence). Aucune clé n'existe pour ce programme : le
    ''' client du serveur de licences refuse toute session, la licence n'est jamais valide et
    ''' chaque contrôle refuse en donnant la raison dans Message.
    ''' </summary>
    Public Class claLicence

#Region "Variables"

        Private _oBag As claBag
        Private _oClientVLS As LicenceClient.claClientVLS
        Private _strMessage As String = String.Empty
        Private _blnValide As Boolean = False
        Private _blnRechercheMAJActivee As Boolean = False
        Private _oGlobal As New claLicenceGlobal
        Private _oLocal As New claLicenceLocal
        Private _oLicenceManager As New claLicenceManager

#End Region

#Region "Evènements"

        ''' <summary>
        ''' Demande de recherche des mises à jour (depuis la fenêtre de licence).
        ''' </summary>
        Public Event Evt_Rechercher_MAJ()

        ''' <summary>
        ''' La session du serveur de licences est arrêtée (le planning ouvert doit être fermé).
        ''' </summary>
        Public Event Session_Arretee()

#End Region

#Region "Constructeur"

        Public Sub New(ByVal p_oBag As claBag)
            _oBag = p_oBag
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Toujours False : aucune licence n'est accordée.
        ''' </summary>
        Public ReadOnly Property Valide() As Boolean
            Get
                Return _blnValide
            End Get
        End Property

        ''' <summary>
        ''' Raison du dernier refus.
        ''' </summary>
        Public ReadOnly Property Message() As String
            Get
                Return _strMessage
            End Get
        End Property

        Public ReadOnly Property [Global]() As claLicenceGlobal
            Get
                Return _oGlobal
            End Get
        End Property

        Public ReadOnly Property Local() As claLicenceLocal
            Get
                Return _oLocal
            End Get
        End Property

        Public ReadOnly Property LicenceManager() As claLicenceManager
            Get
                Return _oLicenceManager
            End Get
        End Property

        ''' <summary>
        ''' Client du serveur de licences (Nothing avant Initialiser).
        ''' </summary>
        Public ReadOnly Property ClientVLS() As LicenceClient.claClientVLS
            Get
                Return _oClientVLS
            End Get
        End Property

        ''' <summary>
        ''' Le module d'ordonnancement n'est ouvert que par une licence valide.
        ''' </summary>
        Public ReadOnly Property Ordonnancement() As Boolean
            Get
                Return _blnValide
            End Get
        End Property

        ''' <summary>
        ''' Active le bouton de recherche des mises à jour de la fenêtre de licence.
        ''' </summary>
        Public Property RechercheMAJActivee() As Boolean
            Get
                Return _blnRechercheMAJActivee
            End Get
            Set(ByVal value As Boolean)
                _blnRechercheMAJActivee = value
            End Set
        End Property

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Démarre la licence du poste : demande une session au serveur de licences, qui la
        ''' refuse. La raison est gardée dans Message et tracée (journal et sortie d'erreur), sans
        ''' fenêtre, l'appelant décidant de la suite.
        ''' </summary>
        Public Sub Initialiser()
            _oClientVLS = New LicenceClient.claClientVLS(String.Empty, Environment.MachineName)
            _blnValide = _oClientVLS.Ouvrir_Session()
            If Not _blnValide Then
                f_Refuser("Aucune licence DirectPlanning n'est installée sur ce poste. " & _oClientVLS.Message)
                Try
                    _oBag.Journal.AjouterInfo(_strMessage)
                    Console.Error.WriteLine(_strMessage)
                Catch ex As IO.IOException
                    ' La trace est secondaire
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Réserve une licence pour un nouveau planning : refusé sans licence valide.
        ''' </summary>
        Public Function Charger_Nouveau() As Boolean
            Return f_Refuser("Votre licence ne permet pas de créer un nouveau planning : aucune licence n'est installée sur ce poste.")
        End Function

        ''' <summary>
        ''' Rend la licence réservée et ferme la session du serveur de licences.
        ''' </summary>
        Public Sub Decharger()
            If _oClientVLS IsNot Nothing Then _oClientVLS.Arreter_Session()
            RaiseEvent Session_Arretee()
        End Sub

        ''' <summary>
        ''' Vrai si la licence autorise ce type de planning (avec ou sans temps de transition) :
        ''' refusé sans licence valide.
        ''' </summary>
        Public Function Autoriser_TypePlanning(ByVal p_eType As eTypePlanning, ByVal p_blnTempsTransition As Boolean) As Boolean
            If p_blnTempsTransition Then
                Return f_Refuser("Votre licence ne permet pas d'utiliser les temps de transition : aucune licence n'est installée sur ce poste.")
            End If
            Return f_Refuser("Votre licence ne permet pas de charger ce type de planning : aucune licence n'est installée sur ce poste.")
        End Function

        ''' <summary>
        ''' Fenêtre "À propos" : version du produit et état de la licence. Aucune clé ne peut y
        ''' être saisie, LicenceManager.LicenceModifiee reste donc False.
        ''' </summary>
        Public Sub Afficher_Fenetre_Apropos()
            Using l_frm As New frmLicence(claGlobalInfo.Version_Produit, If(_strMessage.Length > 0, _strMessage, "Aucune licence n'est installée sur ce poste."), _blnRechercheMAJActivee)
                If l_frm.ShowDialog() = DialogResult.Retry Then
                    RaiseEvent Evt_Rechercher_MAJ()
                End If
            End Using
        End Sub

        Private Function f_Refuser(ByVal p_strMessage As String) As Boolean
            _strMessage = p_strMessage
            Return False
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Offre commerciale couverte par la licence.
    ''' </summary>
    Public Class claLicenceGlobal

        ''' <summary>
        ''' Sans licence : l'offre la plus restreinte (Service).
        ''' </summary>
        Public ReadOnly Property Type_Offre() As AppLayer.eTypeOffre
            Get
                Return AppLayer.eTypeOffre.Service
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Droits de la licence sur ce poste.
    ''' </summary>
    Public Class claLicenceLocal

        ''' <summary>
        ''' Sans licence : aucun import ni enregistrement.
        ''' </summary>
        Public ReadOnly Property ModeAcces() As eModeAccesLicence
            Get
                Return eModeAccesLicence.Aucun
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Gestionnaire de la clé du poste.
    ''' </summary>
    Public Class claLicenceManager

        Private _oClePoste As New claClePoste
        Private _oEval As New claEvalLicence

        Public ReadOnly Property ClePoste() As claClePoste
            Get
                Return _oClePoste
            End Get
        End Property

        Public ReadOnly Property Eval() As claEvalLicence
            Get
                Return _oEval
            End Get
        End Property

        ''' <summary>
        ''' Vrai si une nouvelle licence a été saisie dans la fenêtre de licence : jamais, aucune
        ''' clé ne pouvant y être saisie.
        ''' </summary>
        Public ReadOnly Property LicenceModifiee() As Boolean
            Get
                Return False
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Identité du poste pour le serveur de licences ; CP (clé du poste) est vide faute de licence.
    ''' </summary>
    Public Class claClePoste

        Public ReadOnly Property CP() As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property MachineName() As String
            Get
                Return Environment.MachineName
            End Get
        End Property

        Public ReadOnly Property DomainName() As String
            Get
                Return Environment.UserDomainName
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Période d'évaluation : aucune n'est ouverte.
    ''' </summary>
    Public Class claEvalLicence

        Public ReadOnly Property Activee() As Boolean
            Get
                Return False
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Fenêtre de licence ("À propos") : version, état de la licence, recherche des mises à
    ''' jour (réponse Retry) si elle est activée.
    ''' </summary>
    Friend Class frmLicence
        Inherits Form

        Public Sub New(ByVal p_strVersion As String, ByVal p_strEtat As String, ByVal p_blnRechercheMAJ As Boolean)
            Dim l_lblProduit As New Label
            Dim l_lblEtat As New Label
            Dim l_pnlBoutons As New FlowLayoutPanel
            Dim l_btnFermer As New Button

            Me.Text = "DirectPlanning 2"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ClientSize = New Size(420, 160)

            l_lblProduit.Text = "DirectPlanning 2 " & p_strVersion
            l_lblProduit.Dock = DockStyle.Top
            l_lblProduit.Height = 30
            l_lblEtat.Text = p_strEtat
            l_lblEtat.Dock = DockStyle.Fill

            l_pnlBoutons.Dock = DockStyle.Bottom
            l_pnlBoutons.FlowDirection = FlowDirection.RightToLeft
            l_pnlBoutons.Height = 36
            l_btnFermer.Text = "Fermer"
            l_btnFermer.DialogResult = DialogResult.Cancel
            l_pnlBoutons.Controls.Add(l_btnFermer)
            If p_blnRechercheMAJ Then
                Dim l_btnMAJ As New Button
                l_btnMAJ.Text = "Mises à jour"
                l_btnMAJ.AutoSize = True
                l_btnMAJ.DialogResult = DialogResult.Retry
                l_pnlBoutons.Controls.Add(l_btnMAJ)
            End If

            Me.Controls.Add(l_lblEtat)
            Me.Controls.Add(l_lblProduit)
            Me.Controls.Add(l_pnlBoutons)
            Me.CancelButton = l_btnFermer
        End Sub

    End Class

End Namespace
