' Lists the technical elements that belong to one element number, in a grid ordered by ORDRE and
' restricted by a permanent filter on that number. Formulaire_Configurer must run after
' construction to set the number, build the columns and load the configuration whose labels supply
' the column titles and the window title. Edit, color and delete actions go through
' claAppGestionElementTechnique and frmDetailElementTech. Actualise_Planning records whether the
' caller should redraw the planning once the form closes.
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer

Public Class frmListeElementTechniques
    Inherits frmAdvListeRoot

#Region "Constantes"
#End Region
#Region "Variables"
    ''' <summary>
    ''' The element number shared by the filter, the configuration load, the color action, deletion
    ''' and the detail forms. It stays 0 until Formulaire_Configurer runs.
    ''' </summary>
    Private _intNumElement As Integer
#End Region
#Region "Objets"
    Private WithEvents _oclaGestionTechnique As claAppGestionElementTechnique
    Private _oclaConfigTechnique As claAppGestionConfigElementTechnique
    Private _tabIdxColonneCodes As New SortedList(Of Integer, Integer)
#End Region
#Region "Attributs"
    Private _blnActualisePlanning As Boolean
    ''' <summary>
    ''' Becomes True after a successful color change or an OK edit that reports a display change,
    ''' and never goes back to False within the instance.
    ''' </summary>
    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return _blnActualisePlanning
        End Get

    End Property
#End Region

#Region "Constructeur"
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)
        'Cet appel est requis par le concepteur.
        InitializeComponent()

        _oBag = p_oBag
        _intNumElement = 0


        _strMapping = "ELEMENT_TECHNIQUE"
        _ColumnIdx_Couleur = -1
        _IdxColonneCode = 0
        _NomColonneCode = "COD_ELEMENT_TECHNIQUE"

        _dsSource = p_oPlanning.dsElementTechnique
        _blnAfficheBoutonOrdre = True


        _blnGestionInactif = False
        _strMappingInactif = ""

        _strFiltre = String.Empty

        '----- #955 TRI PAR DEFAUT POUR LES ELEMENTS TECHNIQUES -----
        _strTri = "ORDRE"

        'Création de l'objet de gestion pour ses fonctions
        _oclaGestionTechnique = New claAppGestionElementTechnique(_oBag, _oPlanning)

        _oclaConfigTechnique = New claAppGestionConfigElementTechnique(_oBag, _oPlanning)
        ' The configuration object is only read here, for column titles and the window title.
        _oclaConfigTechnique.Lecture_Seule = True

        _blnActualisePlanning = False

        Formulaire_Initialiser()

    End Sub
#End Region

    ''' <summary>
    ''' Fixes the visible columns in this order: color at 0, order at 1, code at 2 and label at 3.
    ''' The element number column is hidden from view.
    ''' </summary>
    Protected Overrides Function Formulaire_Generer_ListeChamp() As Boolean
        Dim oColonne As Colonne
        Dim intColIdx As Integer = 0

        If MyBase.Formulaire_Generer_ListeChamp Then

            oColonne = _tabListeColonnes.Find(_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.COULEURColumn.ColumnName)
            oColonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "")
            oColonne.blnVisible = True
            oColonne.blnModifiable = False
            oColonne.typType = GetType(Integer)
            oColonne.blnValeurVisible = False
            oColonne.intWidth = 50

            _ColumnIdx_Couleur = 0

            _tabListeColonnes.Set_Ordre_Colonne(oColonne, 0)

            oColonne = _tabListeColonnes.Find(_oPlanning.dsRessource.RESSOURCE.ORDREColumn.ColumnName)
            oColonne.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2845", "#")
            oColonne.ZeroValue = eTextBoxZero.ShowZero
            oColonne.typType = GetType(Integer)
            oColonne.blnVisible = True
            oColonne.blnModifiable = False
            oColonne.intWidth = 30

            _tabListeColonnes.Set_Ordre_Colonne(oColonne, 1)

            ' Charger runs only while EstCharger is false. Once the configuration is loaded, a
            ' later change of _intNumElement does not reload the labels.
            If Not _oclaConfigTechnique.EstCharger Then
                If Not _oclaConfigTechnique.Charger(_intNumElement) Then Return False
            End If

            oColonne = _tabListeColonnes.Find(_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.NUM_ELEMENT_TECHNIQUEColumn.ColumnName)
            oColonne.blnVisualisable = False

            oColonne = _tabListeColonnes.Find(_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.COD_ELEMENT_TECHNIQUEColumn.ColumnName)
            oColonne.strTitre = _oclaConfigTechnique.Enregistrement.LABEL_COD_ELEMENT_TECHNIQUE
            oColonne.intWidth = 90
            oColonne.blnModifiable = False
            oColonne.blnAutoSize = False
            ' The code column index is moved to 2 to match its new place in the grid.
            _IdxColonneCode = 2
            _tabListeColonnes.Set_Ordre_Colonne(oColonne, 2)
            oColonne.blnVisible = True

            oColonne = _tabListeColonnes.Find(_oPlanning.dsElementTechnique.ELEMENT_TECHNIQUE.LIB_ELEMENT_TECHNIQUEColumn.ColumnName)
            oColonne.strTitre = _oclaConfigTechnique.Enregistrement.LABEL_LIB_ELEMENT_TECHNIQUE
            oColonne.intWidth = 150
            oColonne.blnModifiable = False
            oColonne.blnAutoSize = True
            _tabListeColonnes.Set_Ordre_Colonne(oColonne, 3)
            oColonne.blnVisible = True
        Else
            Return False
        End If

        Return True

    End Function

    Public Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, ByVal p_NumEntite As Integer) As Boolean

        _intNumElement = p_NumEntite


        '----- #955 TRI PAR DEFAUT POUR LES ELEMENTS TECHNIQUES -----
        _strTri = "ORDRE"

        ' The number is concatenated directly into the filter text, so element 7 gives
        ' "NUM_ELEMENT_TECHNIQUE = 7".
        _strFiltrePermanent = "NUM_ELEMENT_TECHNIQUE = " & p_NumEntite

        _strNomColonneFiltre = "COD_ELEMENT_TECHNIQUE"

        ' The flag stays False while the columns and grid are rebuilt and is set True just before
        ' the base configuration runs.
        _blnFormulaireCharger = False

        'le bouton permettant l'affichage des colonnes n'est
        'plus autorisé
        Affiche_Bouton_Colonnes = False

        If Not Formulaire_Generer_ListeChamp() Then Return False
        If Not Formulaire_Initialiser_Grille() Then Return False

        If Not _oclaConfigTechnique.EstCharger Then
            If Not _oclaConfigTechnique.Charger(_intNumElement) Then Return False
        End If

        ' %1 in the localized title is replaced by the element label taken from the configuration
        ' record.
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2252", "Liste des éléments techniques '%1' ", New String() {_oclaConfigTechnique.Enregistrement.LABEL_ELEMENT_TECHNIQUE})

        _blnFormulaireCharger = True

        If Not MyBase.Formulaire_Configurer(p_Mode) Then Return False

        ' Users without the reference-table administrator privilege get the list in consultation
        ' mode only.
        If Not _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Privilege_Administrateur_Table_Reference) Then
            Mode_Consultation()
        End If

        Return True
    End Function

    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()
    End Sub


    ''' <summary>
    ''' On failure an error box is shown and the planning flag is left unchanged. The grid is
    ''' reloaded in both cases so it shows the stored colors.
    ''' </summary>
    Protected Overrides Sub Action_Gestion_Couleur(ByVal eTypeActionCouleur As eTypeActionCouleur)

        If Not _oclaGestionTechnique.Action_Gestion_Couleur(_intNumElement, eTypeActionCouleur) Then
            'Erreur lors du chargement rencontré
            '   - message d'erreur
            '   - sortie du formulaire
            Dim strMessage As String = _oBag.Local.GetText(My.Resources.ID_RES, "_#2253", "Une erreur est survenue lors de la modification des couleurs")
            Dim strTitre As String = _oBag.Local.GetText(My.Resources.ID_RES, "_#2254", "Problème interne")

            MessageBox.Show(Me, strMessage, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            'L'enregistrement a été effectué. On répercutera les modifications effectuées sur
            'le planning
            _blnActualisePlanning = True
        End If

        Formulaire_Charger_Grille(True)
    End Sub

    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)
        Dim frmModif As New frmDetailElementTech(_oBag, _oPlanning, Nothing, New claPaletteDP())
        Dim blnConfigure As Boolean
        ' Consultation mode takes precedence over the duplicate request, so a read-only list never
        ' opens the detail form for editing.
        If _blnModeConsultation Then
            blnConfigure = frmModif.Formulaire_Configurer(eModeSaisie.Consultation, _intNumElement, p_Code)
        ElseIf p_Dupliquer Then
            blnConfigure = frmModif.Formulaire_Configurer(eModeSaisie.Dupliquer, _intNumElement, p_Code)
        Else
            blnConfigure = frmModif.Formulaire_Configurer(eModeSaisie.Modifier, _intNumElement, p_Code)
        End If

        ' A form whose configuration failed is not shown.
        If blnConfigure AndAlso frmModif.ShowDialog(Me) = DialogResult.OK Then
            ' This adds to the flag instead of replacing it, so a later OK edit without a display
            ' change keeps an earlier True.
            _blnActualisePlanning = _blnActualisePlanning OrElse frmModif.ActualiseAffichage
        End If

        ' The grid is refreshed whatever the dialog returned, and the detail form is disposed
        ' afterwards.
        gri_Liste.Refresh()

        frmModif.Dispose()

        frmModif = Nothing

    End Sub

    Protected Overrides Sub Action_Nouveau()
        ' Unlike Action_Modifier, the new-element dialog is shown whatever Formulaire_Configurer
        ' returns, and its result leaves Actualise_Planning untouched.
        Dim frmNew As New frmDetailElementTech(_oBag, _oPlanning, Me, New claPaletteDP())
        frmNew.Formulaire_Configurer(eModeSaisie.Nouveau, _intNumElement, "")
        frmNew.ShowDialog(Me)
        frmNew.Dispose()
        frmNew = Nothing
    End Sub

    Protected Overrides Sub Action_Supprimer(ByVal p_Code As Object)
        ' Read-only is lifted only for the load, validation and deletion, and it is set again
        ' afterwards whether or not the record loaded.
        _oclaGestionTechnique.Lecture_Seule = False

        If _oclaGestionTechnique.Charger(_intNumElement, p_Code) Then
            _oclaGestionTechnique.Valider()

            ' _blnSuppression is set only when Supprimer reports success.
            If _oclaGestionTechnique.Supprimer Then
                _blnSuppression = True
            End If

        End If
        _oclaGestionTechnique.Lecture_Seule = True

    End Sub

    Protected Overrides Sub Action_Rechercher_Taches()
        Dim oZone As claZoneDonnee
        Dim strCodeCourant As String

        ' The search is scoped to codes of the ELEMENT_TECHNIQUE mapping for the current element
        ' number, starting from the code selected in the grid.
        oZone = New claZoneDonnee("COD", "ELEMENT_TECHNIQUE", _intNumElement, 0, "")
        strCodeCourant = Grille_Get_Code_Courant()

        frmMain.DefInstance.Action_Rechercher_Taches(oZone, strCodeCourant)
        ' Both handlers are attached on every search and detached again by Form_Recherche_Closing,
        ' so repeated searches do not pile up handlers while the search form closes in between.
        AddHandler frmMain.DefInstance.frmRechercherTache.Actualise_Liste, AddressOf Actualise_Liste
        AddHandler frmMain.DefInstance.frmRechercherTache.Form_Closing, AddressOf Form_Recherche_Closing
    End Sub

    ''' <summary>
    ''' Reloads the list when the search form signals that tasks changed.
    ''' </summary>
    Private Sub Actualise_Liste(ByRef sender As Object, ByRef e As System.EventArgs)

        Formulaire_Raffraichir_Liste(Nothing)

    End Sub

    Private Sub Form_Recherche_Closing(ByRef sender As Object, ByRef e As System.EventArgs)
        'On retire le gestionnaire d'évènements
        RemoveHandler frmMain.DefInstance.frmRechercherTache.Actualise_Liste, AddressOf Actualise_Liste
        RemoveHandler frmMain.DefInstance.frmRechercherTache.Form_Closing, AddressOf Form_Recherche_Closing
    End Sub

    Private Sub _oclaGestionTechnique_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oclaGestionTechnique.Message
        ' Relays the management object's message request to a message box owned by this form. The
        ' user's answer goes back through the ByRef p_Args.Retour, so the raising code can act on
        ' it.
        p_Args.Retour = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut, p_Options)
    End Sub

    Private Sub _oclaGestionTechnique_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _oclaGestionTechnique.Message_Court
        ' Short form of the relay above, without default button or options.
        p_Args.Retour = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)
    End Sub



End Class
