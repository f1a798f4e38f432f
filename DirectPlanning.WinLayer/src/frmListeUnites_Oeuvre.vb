' Lists the work units ("unités d'œuvre") held in the planning's dsUniteOeuvre, built on the
' generic list form frmAdvListeRoot. The constructor sets the base list fields and then calls
' Formulaire_Initialiser, and the overridden hooks define the columns, reference menus and
' actions. Create and edit open a frmDetailUnite_Oeuvre dialog. Delete and colour changes go
' through one claAppGestionUniteOeuvre, whose message events this form answers with message boxes.
' _blnActualisePlanning collects whether any child dialog changed data, and callers read it
' through Actualise_Planning.
Imports CalreVo.Controls
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
Imports CalreVo

Public Class frmListeUnites_Oeuvre
    Inherits frmAdvListeRoot

#Region "Initialisations"
    ''' <summary>
    ''' WithEvents routes this object's Message and Message_Court events to the handlers at the end
    ''' of the class, which hand the user's choice back through p_Args.
    ''' </summary>
    Private WithEvents _oGestionUniteOeuvre As claAppGestionUniteOeuvre
    ''' <summary>
    ''' Set to True by Action_Modifier and Action_Ref_Operation and never reset here, so it stays
    ''' True once any dialog reports changed data during this form's life.
    ''' </summary>
    Private _blnActualisePlanning As Boolean
#End Region

#Region "Constructeur"
    ''' <summary>
    ''' This constructor only builds the controls and sets none of the list fields or the business
    ''' object.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _strMapping = "UNITE_OEUVRE"

        ' Each GetText call passes a resource id together with a French default label.
        _strNomClairTable = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2291", "Unités d'œuvre")

        'Spécifique a cette liste 
        'Index de la colonne contenant la couleur
        _ColumnIdx_Couleur = -1

        'Index de la colonne contenant le code
        _IdxColonneCode = 0
        _NomColonneCode = "COD_UNITE_OEUVRE"

        'Source de données pour cette liste
        _dsSource = p_oPlanning.dsUniteOeuvre

        ' The order button is shown and the list is sorted on ORDRE (see _strTri), so the rows
        ' follow the "#" column.
        _blnAfficheBoutonOrdre = True

        ' Inactive-row handling is off, so no inactive mapping column is given.
        _blnGestionInactif = False
        _strMappingInactif = ""
        _strFiltre = String.Empty
        _strTri = "ORDRE"
        _blnAfficheBoutonSupprimer = True
        Affiche_Bouton_Colonnes = False
        ' It is built from the same bag and planning as the form, so deletes and colour changes
        ' act on the same dsUniteOeuvre that the grid shows.
        _oGestionUniteOeuvre = New claAppGestionUniteOeuvre(_oBag, _oPlanning)
        _blnActualisePlanning = False

        'Initializer la liste
        Formulaire_Initialiser()

    End Sub
#End Region

#Region "Propriétés"
    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return _blnActualisePlanning
        End Get
    End Property
#End Region

#Region "Formulaire"
    ''' <summary>
    ''' If the base configuration fails, the method returns False before the role check. Otherwise,
    ''' a user without Co_Admin is switched to consultation whatever mode was requested.
    ''' </summary>
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean
        If Not MyBase.Formulaire_Configurer(p_Mode) Then
            Return False
        End If
        If Not _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Co_Admin) Then
            Me.Mode_Consultation()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Columns are found by their typed-dataset names and placed at positions 0 to 3: colour,
    ''' order, code, label. The method returns True whether or not the base call succeeded.
    ''' </summary>
    Protected Overrides Function Formulaire_Generer_ListeChamp() As Boolean

        If MyBase.Formulaire_Generer_ListeChamp() Then
            'Informations spécifiques du module
            Dim col As Colonne
            'couleur
            col = _tabListeColonnes.Find(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.COULEURColumn.ColumnName)
            col.strTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0000", "")
            col.blnVisible = True
            col.blnModifiable = False
            col.typType = GetType(Integer)
            ' Only the colour is shown in this column, not its integer value, under an empty
            ' title.
            col.blnValeurVisible = False
            col.intWidth = 50
            _ColumnIdx_Couleur = 0
            _tabListeColonnes.Set_Ordre_Colonne(col, 0)
            'ordre
            col = _tabListeColonnes.Find(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.ORDREColumn.ColumnName)
            col.strTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2845", "#")
            col.ZeroValue = eTextBoxZero.Zerovide
            col.typType = GetType(Integer)
            col.blnVisible = True
            col.blnModifiable = False
            col.intWidth = 30
            _tabListeColonnes.Set_Ordre_Colonne(col, 1)
            'code
            col = _tabListeColonnes.Find(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.COD_UNITE_OEUVREColumn.ColumnName)
            col.strTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2292", "Code")
            col.intWidth = 90
            col.blnModifiable = False
            col.blnAutoSize = False
            ' Action_Ref_Operation and Action_Ref_Ressources read gri_Liste(row, _IdxColonneCode),
            ' so this index must stay equal to the position set on the next line.
            _IdxColonneCode = 2
            _tabListeColonnes.Set_Ordre_Colonne(col, 2)
            col.blnVisible = True

            'libellé
            col = _tabListeColonnes.Find(_oPlanning.dsUniteOeuvre.UNITE_OEUVRE.LIB_UNITE_OEUVREColumn.ColumnName)
            col.strTitre = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#0931", "Libellé")
            col.intWidth = 150
            col.blnModifiable = False
            ' The label is the only column here that auto-sizes. The code column keeps its fixed
            ' 90 width.
            col.blnAutoSize = True
            _tabListeColonnes.Set_Ordre_Colonne(col, 3)
            col.blnVisible = True
        End If

        Return True
    End Function

    Protected Overrides Function Formulaire_Generer_Reference() As Boolean
        ' Each reference entry gives a caption, an icon and the handler that runs for the selected
        ' row.
        Formulaire_Ajoute_Reference(_oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1541", "Machines"), My.Resources.Images.Box_Blue2_16, AddressOf Action_Ref_Ressources)
        Formulaire_Ajoute_Reference(_oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#1406", "Opérations"), My.Resources.Images.Box_Yellow16, AddressOf Action_Ref_Operation)
        Return True
    End Function

    Protected Overrides Function Formulaire_Generer_Action() As Boolean
        Return MyBase.Formulaire_Generer_Action
    End Function

    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()
        Me.Text = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2293", "Liste des unités d'œuvre")
    End Sub

    ''' <summary>
    ''' The role check comes first, so a user without Co_Admin gets consultation even when asking to
    ''' duplicate. Otherwise duplication wins, and the list's own _ModeSaisie is used last.
    ''' </summary>
    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)
        'On instancie l'objet formulaire
        Dim Frm As frmDetailUnite_Oeuvre

        Frm = New frmDetailUnite_Oeuvre(_oBag, _oPlanning, Me, New claPaletteDP)

        'On le configure
        If Not _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Co_Admin) Then
            Frm.Formulaire_Configurer(eModeSaisie.eConsultation, p_Code)
        ElseIf p_Dupliquer Then
            Frm.Formulaire_Configurer(eModeSaisie.eDuplication, p_Code)
        Else
            Frm.Formulaire_Configurer(_ModeSaisie, p_Code)
        End If

        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            _SaisieEnregistree = True
        End If

        ' This check is separate from the dialog result, so a dialog closed without OK that still
        ' changed data will still set the planning-refresh flag.
        If Frm.Donnees_Modifiees Then
            _blnActualisePlanning = True
        End If

        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        Frm.Dispose()
        Frm = Nothing
    End Sub

    Protected Overrides Sub Action_Nouveau()
        'On instancie l'objet formulaire
        Dim Frm As frmDetailUnite_Oeuvre

        Frm = New frmDetailUnite_Oeuvre(_oBag, _oPlanning, Me, New claPaletteDP)
        ' Creation passes an empty code. Unlike Action_Modifier, this path never sets
        ' _blnActualisePlanning.
        Frm.Formulaire_Configurer(eModeSaisie.eCreation, "")

        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            _SaisieEnregistree = True
        End If


        Frm.Dispose()
        Frm = Nothing
    End Sub

    Protected Overrides Sub Action_Supprimer(ByVal p_Code As Object)
        ' The steps run as load, validate, delete. The list is refreshed and the flags are set
        ' only when Supprimer returns True, and a failed load skips everything.
        If _oGestionUniteOeuvre.Charger(p_Code) Then
            _oGestionUniteOeuvre.Valider()
            If _oGestionUniteOeuvre.Supprimer() Then
                Formulaire_Raffraichir_Liste(Nothing)
                _SaisieEnregistree = True
                _blnSuppression = True
            End If
        End If
    End Sub

    Protected Overrides Sub Action_Gestion_Couleur(ByVal eTypeActionCouleur As eTypeActionCouleur)
        ' On failure the method shows the error and returns, leaving _SaisieEnregistree unchanged.
        If Not _oGestionUniteOeuvre.Action_Gestion_Couleur(eTypeActionCouleur) Then
            Dim strMsg As String = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2253", "Une erreur est survenue lors de la modification des couleurs")
            Dim strTitre As String = _oBag.Local.GetText(My.Resources.Resources.ID_RES, "_#2254", "Problème interne")
            MessageBox.Show(Me, strMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        _SaisieEnregistree = True
    End Sub

    ''' <summary>
    ''' A search criterion on UNITE_OEUVRE is built, and the main form runs the task search with it
    ''' and the code of the current grid row.
    ''' </summary>
    Protected Overrides Sub Action_Rechercher_Taches()
        'on instancie la zone de données
        Dim ozdCritere As New claZoneDonnee("COD", "UNITE_OEUVRE", 1, 0)

        'On initialise la zone de données avec le code de l'unité d'oeuvre
        'choisie dans la grille
        Dim strCodeValeur As String = Grille_Get_Code_Courant()

        'On appelle la recherche de tache dans la frm principale
        DirectPlanning.WinLayer.frmMain.DefInstance.Action_Rechercher_Taches(ozdCritere, strCodeValeur)
    End Sub

    ''' <summary>
    ''' With no current row (index -1), the operations list is never shown but is still disposed.
    ''' When it is shown, its own refresh flag is passed up to this form.
    ''' </summary>
    Private Sub Action_Ref_Operation()
        Dim Frm As frmListeOperations
        Frm = New frmListeOperations(_oBag, _oPlanning)
        Dim intLigne As Integer
        intLigne = Me.Ligne_Courante
        If intLigne > -1 Then
            Frm.Formulaire_Configurer(Me._ModeSaisie, gri_Liste(intLigne, _IdxColonneCode))
            Frm.ShowDialog(Me)
            If Frm.Actualise_Planning Then
                _blnActualisePlanning = True
            End If
        End If
        Frm.Dispose()
    End Sub

    ''' <summary>
    ''' This works like Action_Ref_Operation with an extra argument of 1, but the machines list's
    ''' changes are not passed up to _blnActualisePlanning.
    ''' </summary>
    Private Sub Action_Ref_Ressources()
        Dim Frm As frmListeRessources
        Frm = New frmListeRessources(_oBag, _oPlanning)
        Dim intLigne As Integer
        intLigne = Me.Ligne_Courante
        If intLigne > -1 Then
            Frm.Formulaire_Configurer(Me._ModeSaisie, gri_Liste(intLigne, _IdxColonneCode), 1)
            Frm.ShowDialog(Me)
        End If
        Frm.Dispose()
    End Sub

#End Region

#Region "Gestion des evènements"
    Private Sub _oGestionUniteOeuvre_Message( _
   ByVal p_strMessage As String, _
   ByVal p_strTitre As String, _
   ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, _
   ByVal p_Options As System.Windows.Forms.MessageBoxOptions, _
   ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, _
   ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, _
   ByRef p_Args As AppGestionArg) _
   Handles _oGestionUniteOeuvre.Message
        ' The result is written into the ByRef p_Args, so the raising object can read the user's
        ' answer once the event returns. Unlike the colour error box, this one has no owner
        ' window.
        p_Args.Retour = MessageBox.Show(p_strMessage, _
                p_strTitre, _
                p_Boutons, _
                p_Icon, _
                p_BouttonDefaut, _
                p_Options)
    End Sub

    Private Sub _oGestionUniteOeuvre_Message_Court( _
    ByVal p_strMessage As String, _
    ByVal p_strTitre As String, _
    ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, _
    ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, _
    ByRef p_Args As AppGestionArg) _
    Handles _oGestionUniteOeuvre.Message_Court
        ' This short form has no default-button or options arguments.
        p_Args.Retour = MessageBox.Show(p_strMessage, p_strTitre, p_Boutons, p_Icon)
    End Sub

#End Region

End Class
