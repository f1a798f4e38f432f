Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports DirectPlanning.AppLayer
Imports DPAppData

Partial Public Class frmListeGroupes_Ressources
    Inherits frmAdvListeRoot

#Region "Proriétés"


    ''' <summary>
    ''' The group manager used for deleting and recolouring. Its messages are shown to the user
    ''' by the handlers below.
    ''' </summary>
    Private WithEvents _oGestionGroupeRessource As claAppGestionGroupeRessource


    ''' <summary>
    ''' --indique si le planning doit etre actualisé au retour de la liste des 
    ''' groupe de ressources
    ''' </summary>
    ''' <remarks></remarks>
    Private _blnActualisePlanning As Boolean

#End Region

#Region "Constructeurs"

    ''' <summary>
    ''' --Constructeur par défaut
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' --Constructeur surchargé
    ''' </summary>
    ''' <param name="p_oBag">Le bag de l'application</param>
    ''' <param name="p_oPlanning">Le planning de l'application</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)

        ' _oBag and _oPlanning used below come from the base constructor, so this call must
        ' stay first.
        MyBase.New(p_oBag, p_oPlanning)

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        '--définition du champ de manipulation

        _strMapping = "GROUPE_RESSOURCE"

        '--Définit l'en-tête de la colonne de regroupement
        If _oPlanning.Type_Planning = eTypePlanning.GANTT_CHARGE Then
            ' For a load Gantt the groups are called sections and the header is translated
            ' text. Other planning types take the name from the registry.
            _strNomClairTable = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1726", "Sections") 'section
        Else
            _strNomClairTable = CStr(p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ressources, _
                    eSousChapitreSysRegistre_General.Nom_Ressource_Informatif, _
                    eCleSysRegistre_Ressource.Groupe_Ressource))
        End If

        '--défintion de l'index de la colonne couleur
        _ColumnIdx_Couleur = -1

        '--Définit la clé de tri de l'index
        _IdxColonneCode = 0
        ' This is the column name of the group code. Action_Ref_Operation filters the machine
        ' list on the same name.
        _NomColonneCode = "COD_GROUPE_RESSOURCE"

        '--Définit les propriétés spécifiques des boutons ordre et supprimer
        _dsSource = p_oPlanning.dsGroupeRessource
        ' The order arrows are shown, and groups have no inactive flag, so the inactive
        ' mapping stays empty.
        _blnAfficheBoutonOrdre = True
        _blnGestionInactif = False
        _strMappingInactif = ""

        '--Aucun filtre sur les groupes de ressources
        _strFiltre = String.Empty

        '--Par défaut la grille autorise la suppression
        _blnAfficheBoutonSupprimer = True

        '--Met à jour le paramètrage de la barre de boutons
        Me.Affiche_Bouton_Colonnes = False

        ' WithEvents on the field wires Message and Message_Court to the handlers below as
        ' soon as it is assigned.
        _oGestionGroupeRessource = New claAppGestionGroupeRessource(_oBag, _oPlanning)

        '--Initialise la variable de mise à jour avec la valeur par défaut
        _blnActualisePlanning = False

        ' This is called after every field above is assigned, so any setting moved below this
        ' line would not yet be set while the form initialises.
        Formulaire_Initialiser()

    End Sub

#End Region

#Region "Accésseurs"

    ''' <summary>
    ''' --indique ci le planning doit etre actualisé au retour de la liste des groupes de ressources
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Actualise_Planning()
        Get
            ' Any saved edit, creation, deletion or machine-list change sets
            ' _blnActualisePlanning, and a reorder with the arrows sets _blnChangementOrdre,
            ' so the caller refreshes the plan if either happened.
            Return (_blnActualisePlanning Or _blnChangementOrdre)
        End Get
    End Property

#End Region

#Region "Méthodes"

    ''' <summary>
    ''' --Configure le formulaire après l'initialisation de la grille
    ''' </summary>
    ''' <param name="p_Mode">Le type d'action sur la liste reçu en paramètre</param>
    ''' <returns>Vrai si l'opération a réussi faux sinon</returns>
    ''' <remarks></remarks>
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean

        ' If the base configuration fails, this method stops before applying the privilege
        ' check.
        If Not MyBase.Formulaire_Configurer(p_Mode) Then Return False

        '--En fonction de la licence de l'utilisateur rend la grille en 
        '--lecture seule
        If Not _oPlanning.Utilisateur_Courant.Test_Role(ePrivilegesUtilisateur.Modifie) Then
            ' Users without the Modifie privilege get a read-only list.
            Me.Mode_Consultation()
        End If

        Return True

    End Function


    ''' <summary>
    ''' --Définit la liste des champs à afficher pour les groupes de ressources
    ''' </summary>
    ''' <returns>Vrai si l'opération a réussi faux sinon</returns>
    ''' <remarks></remarks>
    Protected Overrides Function Formulaire_Generer_ListeChamp() As Boolean


        '-- trier sur l'ordre pour que les éventuels changements d'ordre avec les 
        '--flèche soient pas retraités par le filtre
        '-- et que ces champs soient automatiquement pris en compte
        '--et en mode readonly

        _strTri = "ORDRE"

        ' _strTri is set before this call so the base list sorts the rows on ORDRE.
        If MyBase.Formulaire_Generer_ListeChamp() Then

            '--détail des champs
            Dim ocItem As Colonne

            '--Génère le champ couleur
            ocItem = _tabListeColonnes.Find(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.COULEURColumn.ColumnName)
            '--Titre de la colonne 
            ocItem.strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0000", "")
            ocItem.blnVisible = True
            ocItem.blnModifiable = False
            ocItem.typType = GetType(Integer)
            ' Only the colour is painted, not the integer value behind it, and the cell cannot
            ' be edited.
            ocItem.blnValeurVisible = False
            ocItem.intWidth = 50
            '--initialise l'index de la colonne couleur
            _ColumnIdx_Couleur = 0

            ' Position 0 must stay equal to _ColumnIdx_Couleur set just above, otherwise the
            ' colour would be drawn in another column.
            _tabListeColonnes.Set_Ordre_Colonne(ocItem, 0)


            '--Génère le champ ordre
            ocItem = _tabListeColonnes.Find(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.ORDREColumn.ColumnName)
            '--Titre de la colonne 
            ocItem.strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2845", "#")
            ' An order of zero shows as an empty cell instead of 0.
            ocItem.ZeroValue = eTextBoxZero.Vide
            ocItem.typType = GetType(Integer)

            ocItem.blnVisible = True
            ocItem.blnModifiable = False
            ocItem.intWidth = 30
            _tabListeColonnes.Set_Ordre_Colonne(ocItem, 1)

            '--Initialisation du champ code sous réserve que l'entité existe
            ocItem = _tabListeColonnes.Find(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName)
            '--en cas de gantt 
            If _oPlanning.Type_Planning = eTypePlanning.GANTT_CHARGE Then
                '--Affectation spécifique pour le code
                ocItem.strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0197", "Code section")
            Else
                '--Affectation du code automatiquement en tenant compte des valeurs dans le registre
                ocItem.strTitre = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ressources, _
                                                                             eSousChapitreSysRegistre_General.Nom_Ressource_Informatif, _
                                                                             eCleSysRegistre_Ressource.Groupe_Ressource_Code))
            End If

            ocItem.intWidth = 90
            ocItem.blnModifiable = False
            ocItem.blnAutoSize = False
            '--K0404-04-00791 : Il faut toujours avoir une clé de tri tu type COD ou ORDRE 
            _IdxColonneCode = 2

            ' Position 2 must stay equal to _IdxColonneCode, because Action_Ref_Operation
            ' reads the group code from that grid column.
            _tabListeColonnes.Set_Ordre_Colonne(ocItem, 2)
            ocItem.blnVisible = True
            '--Initialise le libellé sous réserve que l'entité existe
            ocItem = _tabListeColonnes.Find(_oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.LIB_GROUPE_RESSOURCEColumn.ColumnName)

            If _oPlanning.Type_Planning = eTypePlanning.GANTT_CHARGE Then
                '--Affectation spécifique pour le libellé
                ocItem.strTitre = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0198", "Libellé section")
            Else
                '--Affectation du libellé automatiquement en tenant compte du séparateur
                ocItem.strTitre = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ressources, _
                                                                             eSousChapitreSysRegistre_General.Nom_Ressource_Informatif, _
                                                                             eCleSysRegistre_Ressource.Groupe_Ressource_Libelle))
            End If

            '--Largeur par défaut
            ocItem.intWidth = 150
            ocItem.blnModifiable = False
            ' The label takes up the remaining width, while the code keeps its fixed 90
            ' pixels.
            ocItem.blnAutoSize = True
            _tabListeColonnes.Set_Ordre_Colonne(ocItem, 3)
            ocItem.blnVisible = True

        End If

        Return True

    End Function

    ''' <summary>
    ''' --Ajoute les références propres aux groupes de ressources(traduction machines)
    ''' </summary>
    ''' <returns>True si la configuration a réussi, false sinon</returns>
    ''' <remarks></remarks>
    Protected Overrides Function Formulaire_Generer_Reference() As Boolean

        Dim strReference As String

        '--Configure la référence vers les machines
        If _oPlanning.Type_Planning = eTypePlanning.GANTT_CHARGE Then
            '--Charge la traduction des machines par l'intermédiaire du kernel
            strReference = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2256", "Machines associées")
        Else
            '--Charge la traduction des machines par l'intermédiaire du SysRegistre
            strReference = CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ressources, _
                                                                      eSousChapitreSysRegistre_General.Nom_Ressource_Informatif, _
                                                                      eCleSysRegistre_Ressource.Machine))
        End If

        ' The reference button opens the machines of the selected group through
        ' Action_Ref_Operation.
        Formulaire_Ajoute_Reference(strReference, My.Resources.Images.Box_Blue2_16, AddressOf Action_Ref_Operation)

        Return True

    End Function


    ''' <summary>
    ''' --Localise le formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Formulaire_Localiser()

        MyBase.Formulaire_Localiser()

        If _oPlanning.Type_Planning = eTypePlanning.GANTT_CHARGE Then
            '--titre du formulaire
            Me.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2243", "Liste des sections") 'liste des sections
        Else
            ' 18/02/13 - Titre du formulaire
            Me.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2257", "Liste des groupes de ressources '%1' ", _
                                         CStr(_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Ressources, _
                                         eSousChapitreSysRegistre_General.Nom_Ressource_Informatif, _
                                         eCleSysRegistre_Ressource.Groupe_Ressource)))
        End If

    End Sub

    ''' <summary>
    ''' --Action à effectuer sur le double clic
    ''' </summary>
    ''' <param name="p_Dupliquer"> si True alors on doit dupliquer l'élement double cliqué</param>
    ''' <param name="p_Code">Le code sélectionné</param>
    ''' <remarks></remarks>
    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)

        '--Alloue la fenêtre de saisie des groupes de ressource
        Dim ofrmApp As New frmDetailGroupe_Ressource(_oBag, _oPlanning, Me, New claPaletteDP)

        '--Appelle la fenêtre de saisie en l'initialisant en fonction du mode de lancement
        If _blnModeConsultation Then
            ' Consultation takes priority, so a read-only list never opens the editor in
            ' duplicate or edit mode.
            ofrmApp.Formulaire_Configurer(eModeSaisie.Consulting, p_Code)
        ElseIf p_Dupliquer Then
            ofrmApp.Formulaire_Configurer(eModeSaisie.Duplicating, p_Code)
        Else
            ofrmApp.Formulaire_Configurer(eModeSaisie.Editing, p_Code)
        End If

        '--Affiche la fenêtre modale 
        ofrmApp.ShowDialog(Me)

        '--La saisie a-t-elle été effectuée ?
        If ofrmApp.Donnees_Modifiees Then
            '--Déclanche le rafraichissement du planning
            _blnActualisePlanning = True
        End If

        ' A form shown with ShowDialog is not disposed when it closes, so it is released here,
        ' after Donnees_Modifiees has been read.
        ofrmApp.Dispose()

        ofrmApp = Nothing

    End Sub

    ''' <summary>
    ''' --Lance une création depuis la grille
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Action_Nouveau()

        '--Alloue la fenêtre de saisie des groupes de ressources
        Dim ofrmApp As New frmDetailGroupe_Ressource(_oBag, _oPlanning, Me, New claPaletteDP)

        '--Appelle la fenêtre de saisie en l'initialisant en mode création
        ofrmApp.Formulaire_Configurer(eModeSaisie.Creating, "")

        '--Affiche la fenetre modale
        ofrmApp.ShowDialog(Me)

        '--libére ressources
        ofrmApp.Dispose()

        '--indique que le planning devra etre rafraichi
        _blnActualisePlanning = True

        ofrmApp = Nothing

    End Sub

    ''' <summary>
    ''' --supprime le code dont on passe le code en paramètre
    ''' </summary>
    ''' <param name="p_Code">le code à supprimer</param>
    ''' <remarks></remarks>
    Protected Overrides Sub Action_Supprimer(ByVal p_Code As Object)

        ' The group must load before it can be deleted. If loading or deletion fails, both
        ' flags stay unchanged.
        If _oGestionGroupeRessource.Charger(p_Code) Then

            If _oGestionGroupeRessource.Supprimer() Then
                ' The base list reads this flag to know a row was removed.
                _blnSuppression = True
                _blnActualisePlanning = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' --Lance la recherche des tâches associées au couple nom/valeur passé en paramètre
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Action_Rechercher_Taches()

        Dim strValeur As String
        ' This zone names the COD field of GROUPE_RESSOURCE, and the main window searches
        ' tasks on it.
        Dim ozidCourant As New claZoneDonnee("COD", "GROUPE_RESSOURCE", 1, 0, "")

        '--Récupère la valeur courante de la grille
        strValeur = Grille_Get_Code_Courant()

        ' The task search runs in the main window with the group code of the current row.
        frmMain.DefInstance.Action_Rechercher_Taches(ozidCourant, strValeur)

    End Sub

    ''' <summary>
    ''' --Action de la référence machine
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_Ref_Operation()

        Dim ofrm As New frmListeRessources(_oBag, _oPlanning)
        Dim intLigne As Integer

        'gestion du clic d'accés à la liste des ressources
        intLigne = Me.Ligne_Courante
        ' -1 means no row is selected, and then the machine list is not shown. The form is
        ' still disposed below in both cases.
        If intLigne > -1 Then
            'on recupere le code groupe
            ofrm.Colonne_Filtrage = "COD_GROUPE_RESSOURCE"
            ' Passing the list's own mode carries read-only mode into the machine list, and
            ' the code taken from the code column becomes its filter value.
            ofrm.Formulaire_Configurer(_ModeSaisie, gri_Liste(intLigne, _IdxColonneCode))

            ofrm.ShowDialog(Me)

            '--Répercute les modifications
            If ofrm.Actualise_Planning Then _blnActualisePlanning = True

        End If

        ofrm.Dispose()
        ofrm = Nothing

    End Sub

    ''' <summary>
    ''' --gestion des couleurs
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Action_Gestion_Couleur(ByVal eTypeActionCouleur As CalreVo.Controls.VSDBListeCouleur.eTypeActionCouleur)

        ' On failure an error is shown and nothing is marked as saved. On success the list
        ' records that the colours were saved.
        If Not _oGestionGroupeRessource.Action_Gestion_Couleur(eTypeActionCouleur) Then

            Dim strMsg As String = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2253", "Une erreur est survenue lors de la modification des couleurs")
            Dim strTitre As String = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2254", "Problème interne")

            MessageBox.Show(Me, strMsg, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else
            Me._SaisieEnregistree = True
        End If

    End Sub

    ''' <summary>
    ''' This relays a question from the group manager to the user as a modal box over this list.
    ''' The answer goes back through the ByRef p_Args.Retour.
    ''' </summary>
    Private Sub _oGestionGroupeRessource_Message(ByVal p_strMessage As String, _
                                                ByVal p_strTitre As String, _
                                                ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, _
                                                ByVal p_Options As System.Windows.Forms.MessageBoxOptions, _
                                                ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, _
                                                ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, _
                                                ByRef p_Args As AppGestionArg) Handles _oGestionGroupeRessource.Message


        Dim eResult As DialogResult
        ' MessageBox.Show expects icon and default button before options, which differs from
        ' the order of this handler's parameters.
        eResult = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut, p_Options)

        p_Args.Retour = eResult

    End Sub

    ''' <summary>
    ''' This is the short form of the relay, with no default button or options. The answer also
    ''' goes back through p_Args.Retour.
    ''' </summary>
    Private Sub _oGestionGroupeRessource_Message_Court(ByVal p_strMessage As String, _
                                                       ByVal p_strTitre As String, _
                                                       ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, _
                                                       ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, _
                                                       ByRef p_Args As AppGestionArg) _
     Handles _oGestionGroupeRessource.Message_Court

        Dim eResult As DialogResult
        eResult = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)

        p_Args.Retour = eResult

    End Sub

#End Region

End Class
