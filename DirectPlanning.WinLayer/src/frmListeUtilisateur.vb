Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

''' <summary>
''' Lists users. Deleting a user deactivates it through FLAG_ACTIF, and the admin (ID 0) can never
''' be deactivated.
''' </summary>
Public Class frmListeUtilisateur
    Inherits frmAdvListeRoot
    Private _dsModeAffichage As dsModeAffichage0
    Private _blnModification As Boolean

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        'cette procédure est appelée lors de la création de cette classe
        ' This call is required by the Windows Form Designer.
        Call MyBase.New(p_oBag, p_oPlanning)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _oBag = p_oBag
        _strMapping = "Sys_User"

        _strNomClairTable = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2294", "Utilisateurs")

        'Spécifique a cette liste 
        'Index de la colonne contenant la couleur
        _ColumnIdx_Couleur = -1

        'Index de la colonne contenant le code
        _IdxColonneCode = 0

        'Source de données pour cette liste
        _dsSource = p_oPlanning.dsSysUser

        _dsModeAffichage = p_oPlanning.dsModeAffichage

        _blnAfficheBoutonOrdre = False

        _blnGestionInactif = True
        ' Inactive rows are handled through this column. The same flag drives the delete buttons
        ' in Grille_Selection_Change.
        _strMappingInactif = "FLAG_ACTIF"
        _strFiltre = String.Empty
        Affiche_Bouton_Couleur = False
        Affiche_Bouton_Colonnes = False
        Affiche_Bouton_Recherche_Taches = False

        'Initializer la liste
        Formulaire_Initialiser()
    End Sub

    Protected Overrides Function Formulaire_Generer_ListeChamp() As Boolean

        If Not MyBase.Formulaire_Generer_ListeChamp() Then
            Return False
        End If
        'Informations spécifiques du module
        Dim col As Colonne

        'ID_USER
        col = _tabListeColonnes.Find("Id_User")
        col.strTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2845", "#")
        col.blnVisible = True
        col.blnModifiable = False
        col.ZeroValue = eTextBoxZero.Zerovide
        col.intWidth = 30
        _tabListeColonnes.Set_Ordre_Colonne(col, 0)
        'Login
        col = _tabListeColonnes.Find("Login")
        col.strTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1820", "Login")
        col.blnVisible = True
        col.blnModifiable = False
        col.intWidth = 60

        ' Login is the code column shown at position 1. The record key used by the actions is
        ' still column 0 of the data view.
        _IdxColonneCode = 1
        _tabListeColonnes.Set_Ordre_Colonne(col, 1)

        'Nom
        col = _tabListeColonnes.Find("Nom")
        col.strTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1821", "Nom")
        col.intWidth = 80
        col.blnModifiable = False
        col.blnAutoSize = True
        _tabListeColonnes.Set_Ordre_Colonne(col, 2)
        col.blnVisible = True
        'Prénom
        col = _tabListeColonnes.Find("Prenom")
        col.strTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1824", "Prénom")
        col.intWidth = 80
        col.blnModifiable = False
        _tabListeColonnes.Set_Ordre_Colonne(col, 3)
        col.blnVisible = True
        'Actif
        col = _tabListeColonnes.Find("Flag_Actif")
        col.intWidth = 40
        col.strTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0983", "Actif")
        ' Grille_Selection_Change reads grid column 6 as the active flag, so this position must
        ' not change without updating it.
        _tabListeColonnes.Set_Ordre_Colonne(col, 6)
        col.blnVisible = True
        'On rend invisible la colonne des mots de passe
        col = _tabListeColonnes.Find("Password")
        ' Passwords and privileges are kept out of the grid and cannot be made visible by the
        ' user.
        col.blnVisualisable = False
        'Privilege
        col = _tabListeColonnes.Find("Privileges")
        col.blnVisualisable = False
        'Niveau d'accès au planning
        col = _tabListeColonnes.Find("Niveau_Acces_Planning")
        col.blnVisible = True
        col.strTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2295", "Niveau accès")
        _tabListeColonnes.Set_Ordre_Colonne(col, 5)
        col.intWidth = 80
        'Email
        col = _tabListeColonnes.Find("Email")
        col.blnVisible = True
        col.strTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1819", "Email")
        _tabListeColonnes.Set_Ordre_Colonne(col, 4)
        col.blnAutoSize = True
        col.intWidth = 100

        col = _tabListeColonnes.Find("ID_MODE_AFFICHAGE_DEFAUT")
        col.blnVisible = False
        col.blnVisualisable = False
        Return True
    End Function

    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()
        Me.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2296", "Liste des utilisateurs")
    End Sub

    Protected Overrides Function Formulaire_Generer_Action() As Boolean
        Return True

    End Function

    Protected Overrides Function Formulaire_Generer_Reference() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The user is identified by column 0 of the current view row, the generated ID. If that value
    ''' does not parse as an integer, no form is shown. The wait cursor is reset before the modal
    ''' dialog opens.
    ''' </summary>
    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)
        'on affiche le curseur de sablier
        Me.Cursor = Cursors.WaitCursor


        'Cette procédure est appelée lors d'un clic sur le bouton Modifier.
        Dim frm As frmDetailUtilisateur
        frm = New frmDetailUtilisateur(_oBag, _dsSource, _oPlanning, Me)

        'on récupère le code de la ligne sélectionnée dans la grille
        'Ici il n'y a pas de code, la clé primaire est l'ID (identifiant généré par la DB) 

        Dim intCodeUtilisateur As Integer

        If Integer.TryParse(_dv_Liste(Ligne_Courante())(0), intCodeUtilisateur) Then
            If p_Dupliquer Then
                frm.Formulaire_Configurer(eModeSaisie.eDuplication, intCodeUtilisateur)
            Else
                frm.Formulaire_Configurer(eModeSaisie.eModification, intCodeUtilisateur)
            End If

            Me.Cursor = Cursors.Default

            ' Formulaire_Configurer can leave the form disposed; it is then not shown.
            If Not frm.IsDisposed Then
                frm.ShowDialog(Me)
            End If
        Else
            Me.Cursor = Cursors.Default
        End If

        'Supprimer la feuille.
        frm.Dispose()
        frm = Nothing
    End Sub

    Protected Overrides Sub Action_Nouveau()
        'on affiche le curseur de sablier
        Me.Cursor = Cursors.WaitCursor

        Dim frm As frmDetailUtilisateur
        frm = New frmDetailUtilisateur(_oBag, _dsSource, _oPlanning, Me)
        frm.Formulaire_Configurer(eModeSaisie.eCreation, Nothing)
        Me.Cursor = Cursors.Default
        If Not frm.IsDisposed Then
            frm.ShowDialog(Me)
        End If

        'Supprimer la feuille.
        frm.Dispose()
        frm = Nothing
    End Sub

    ''' <summary>
    ''' p_Code is ignored; the ID comes from the current view row. The two early exits skip the list
    ''' refresh. Every other path refreshes it, including when the user answers No.
    ''' </summary>
    Protected Overrides Sub Action_Supprimer(ByVal p_Code As Object)
        'on est sûr de la suppression ?
        Dim ods0 As dsSysUser
        Dim strMessage As String


        Dim intCodeUtilisateur As Integer
        ods0 = _dsSource
        'Demander la confirmation de suppression
        strMessage = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2297", "Etes-vous sûr de vouloir désactiver cet utilisateur ?")

        Dim StrTitre As String = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2289", "Désactivation d'un utilisateur.")
        If Not Integer.TryParse(_dv_Liste(Ligne_Courante())(0), intCodeUtilisateur) Then
            strMessage = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2298", "Le code fourni par le système n'est pas correct")
            MsgBox(strMessage, MsgBoxStyle.Exclamation, StrTitre)
            Exit Sub
        End If

        ' ID 0 is the admin user, which is refused before any confirmation is asked.
        If intCodeUtilisateur = 0 Then
            strMessage = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2299", "Il n'est pas possible de désactiver l'utilisateur < admin >.")
            MsgBox(strMessage, MsgBoxStyle.Exclamation, StrTitre)
            Exit Sub
        End If

        If MsgBox(strMessage, MsgBoxStyle.YesNo + MsgBoxStyle.Question, StrTitre) = MsgBoxResult.Yes Then
            Dim oGestion As claAppGestionUtilisateur
            oGestion = New claAppGestionUtilisateur(_oBag, _oPlanning)

            If oGestion.Charger(intCodeUtilisateur) Then
                oGestion.Valider()

                If oGestion.Supprimer() Then
                Else
                    strMessage = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2300", "Une erreur est survenue lors de la suppression.")
                    MsgBox(strMessage, MsgBoxStyle.Exclamation, StrTitre)
                End If
                ' Enregistrer runs after Supprimer whatever Supprimer returned.
                oGestion.Enregistrer()
            End If
        End If
        Formulaire_Raffraichir_Liste(Nothing)
    End Sub

    ''' <summary>
    ''' Delete is enabled only for active users, read from grid column 6. With no current row, the
    ''' buttons keep the state the base class gave them.
    ''' </summary>
    Protected Overrides Sub Grille_Selection_Change()
        'Cette procédure est appelée si la sélection d'une ligne change dans la grille
        MyBase.Grille_Selection_Change()

        'on vérifie s'il existe une ligne sélectionnée dans la grille
        If Me.gri_Liste.CurrentRowIndex < 0 Then
            Exit Sub
        End If

        If CBool(gri_Liste.Item(gri_Liste.CurrentRowIndex, 6)) Then
            ts_btn_Liste_Supprimer.Enabled = True
            ts_pop_Liste_Supprimer.Enabled = True
        Else
            ts_btn_Liste_Supprimer.Enabled = False
            ts_pop_Liste_Supprimer.Enabled = False
        End If

    End Sub

End Class
