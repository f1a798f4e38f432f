#Region "Imports"

Imports DirectPlanning.AppLayer
Imports CalreVo.Controls

#End Region

''' <summary>Classe de gestion du formulaire frmListeSemaineType.</summary>
''' <remarks>
''' </remarks>
Public Class frmListeSemainesType
    Inherits frmAdvListeRoot

    ''' <summary>
    ''' WithEvents is needed for the Handles clause on the Click handler. The item only exists once
    ''' Formulaire_Initialiser has run, so Formulaire_Localiser and the grid handlers depend on that
    ''' order.
    ''' </summary>
    Private WithEvents _tsEmploi As ToolStripItem

#Region "Declaration des variables"

    'Initialisation de la variable de sélection de la semaine
    Private _strCodeSemaineSelectionnee As String = String.Empty

    'Déclarer une référence à la classe de gestion
    Private WithEvents _ClaSemaine As claAppGestionSemaine
    ''' <summary>
    ''' Only Action_Modifier sets this flag.
    ''' </summary>
    Private _blnActualisePlanning As Boolean
#End Region

#Region "INITIALISATION"
    ''' <summary>Constructeur du formulaire frmListeSemainesType.</summary>
    ''' <remarks></remarks>
    ''' <param name="p_oBag">Conteneur de variables globales.</param>
    ''' <param name="p_oPlanning">Noyau de l'agrole.</param>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As ClaAppPlanning)
        MyBase.New(p_oBag, p_oPlanning)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _blnGestionInactif = False
        _ColumnIdx_Couleur = -1 : _dsSource = _oPlanning.dsCalendrier
        ' The permanent filter keeps only category 1 weeks. Action_Nouveau and Action_Modifier set
        ' Categorie = 1 on the detail form so that created or edited weeks stay in this list.
        _strMapping = "SEMAINE_TYPE" : _strTri = "ORDRE" : _strNomColonneFiltre = String.Empty : _strFiltrePermanent = "CATEGORIE_SEMAINE_TYPE = 1" : _strFiltre = String.Empty
        _blnAfficheBoutonOrdre = True

        'Instancier la nouvelle classe de gestion
        _ClaSemaine = New claAppGestionSemaine(_oBag, _oPlanning)
        ' This runs after InitializeComponent, so it overrides the True set in the designer.
        Affiche_Bouton_Recherche_Taches = False
    End Sub

    ''' <summary>
    ''' Permet de sélectionner la semaine passée une fois le formulaire chargé.
    ''' </summary>
    Public Property Code_Semaine_Selectionner() As String
        Get
            Return _strCodeSemaineSelectionnee
        End Get
        Set(ByVal value As String)
            _strCodeSemaineSelectionnee = value
            ' Selection runs as soon as the value is set. It only scans rows already in _dv_Liste,
            ' so a code set before the list is filled, or a blank code, selects nothing.
            Selection_Semaine()
        End Set
    End Property

    ''' <summary>
    ''' Indique si le planning doit être réactualisé
    ''' </summary>
    Public ReadOnly Property Actualise_Planning() As Boolean
        Get
            Return _blnActualisePlanning
        End Get
    End Property

    ''' <summary>
    ''' Modifie la couleur de la semaine type sélectionnée
    ''' </summary>
    ''' <param name="eTypeActionCouleur" ></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Action_Gestion_Couleur(ByVal eTypeActionCouleur As eTypeActionCouleur)
        ' The entry is marked as saved only when the colour change succeeded.
        If Not _ClaSemaine.Action_Gestion_Couleur(eTypeActionCouleur) Then
            Dim strMessage As String = _oBag.Local.GetText(My.Resources.ID_RES, "_#2253", "Une erreur est survenue lors de la modification des couleurs")
            Dim strTitre As String = _oBag.Local.GetText(My.Resources.ID_RES, "_#2254", "Problème interne")
            MessageBox.Show(Me, strMessage, strTitre, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            _SaisieEnregistree = True
        End If
    End Sub

    ''' <summary>Initialisation de le formulaire en intégrant les boutons de filtres.</summary>
    ''' <remarks></remarks>
    Public Overrides Function Formulaire_Initialiser() As Boolean
        'Cacher le bouton de choix des colonnes
        Affiche_Bouton_Colonnes = False
        ' Both settings override the designer values, because this runs after the constructor.
        Affiche_Bouton_Couleur = True

        'Instanciation du bouton des cas d'emploi
        _tsEmploi = New System.Windows.Forms.ToolStripButton()
        _tsEmploi.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1526", "Cas d'emploi")
        _tsEmploi.Alignment = ToolStripItemAlignment.Right
        _tsEmploi.Image = My.Resources.Images.zoom
        ' The button stays disabled until a row is current. Grille_Selection_Change,
        ' Action_Nouveau and Action_Supprimer update it.
        _tsEmploi.Enabled = False

        ' The button is inserted at index 0 but aligned to the right of the tool bar.
        ts_bar_Liste.Items.Insert(0, _tsEmploi)
        Return MyBase.Formulaire_Initialiser()
    End Function

    ''' <summary>Fonction de redéfinition de la configuration du formulaire.
    ''' <newpara>Cette fonction permet d'adapter la liste des champs aux besoins spécifiques, en masquant ou affichant ces derniers si besoin est.</newpara></summary>
    ''' <param name="p_Mode">Mode </param>
    ''' <remarks></remarks>
    Public Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie) As Boolean
        If Not MyBase.Formulaire_Configurer(p_Mode) Then Return False

        ' This is reached only when the base configuration succeeded; otherwise False is returned
        ' with the button left as is.
        grf_Liste.BtnVisible = False

        Return True
    End Function
    ''' <summary>Création de la liste des champs disponibles.</summary>
    ''' <remarks></remarks>
    Protected Overrides Function Formulaire_Generer_ListeChamp() As Boolean

        If Not MyBase.Formulaire_Generer_ListeChamp() Then Return False

        Dim Champ As Colonne
        Dim i As Integer
        Dim j As Integer

        'CODE_SEMAINE_TYPE
        Champ = _tabListeColonnes.Find(_oPlanning.dsCalendrier.SEMAINE_TYPE.COD_SEMAINE_TYPEColumn.ColumnName)
        With Champ
            .blnVisible = False
            .blnModifiable = False
            .typType = GetType(String)
            .blnValeurVisible = False
        End With

        ' The code column must stay at position 0: Selection_Semaine and the usage button read the
        ' week code from grid column 0.
        _IdxColonneCode = 0
        _tabListeColonnes.Set_Ordre_Colonne(Champ, 0)

        'COULEUR
        Champ = _tabListeColonnes.Find(_oPlanning.dsCalendrier.SEMAINE_TYPE.COULEURColumn.ColumnName)
        With Champ
            .strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0000", "")
            .blnVisible = True
            .blnModifiable = False
            .typType = GetType(Integer)
            .blnValeurVisible = False
            .blnFiltreVisible = False
            .intWidth = 50
        End With
        ' This must match the position given just below. It stays -1 from the constructor until
        ' this list of fields has been built.
        _ColumnIdx_Couleur = 1
        _tabListeColonnes.Set_Ordre_Colonne(Champ, 1)


        'ORDRE
        Champ = _tabListeColonnes.Find(_oPlanning.dsCalendrier.SEMAINE_TYPE.ORDREColumn.ColumnName)
        With Champ
            .strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#2845", "#")
            .ZeroValue = eTextBoxZero.Display
            .typType = GetType(Integer)
            .blnVisible = True
            .blnModifiable = False
            .blnFiltreVisible = False
            .intWidth = 30
        End With
        _tabListeColonnes.Set_Ordre_Colonne(Champ, 2)

        'LIBELLE_SEMAINE
        Champ = _tabListeColonnes.Find(_oPlanning.dsCalendrier.SEMAINE_TYPE.LIB_SEMAINE_TYPEColumn.ColumnName)
        With Champ
            .strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0931", "Libellé")
            .typType = GetType(String)
            .blnVisible = True
            .blnModifiable = False
            .intWidth = 180
            .blnFiltreVisible = True
            .blnAutoSize = True

        End With
        _tabListeColonnes.Set_Ordre_Colonne(Champ, 3)

        'NOM_JOURTYPE
        j = 4
        ' Days 1 to 7 (Monday to Sunday) take grid positions 4 to 10. For example, J3 goes to
        ' position 6. Each column follows the relation JOUR_TYPE_SEMAINE_TYPE_J{i} and shows the
        ' day type label instead of its code.
        For i = 1 To 7
            Champ = _tabListeColonnes.Find(_oPlanning.dsCalendrier.SEMAINE_TYPE.Columns("J" + CStr(i) + "_COD_JOUR_TYPE").ColumnName)
            Select Case i
                Case 1
                    Champ.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0087", "Lundi")
                Case 2
                    Champ.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0088", "Mardi")
                Case 3
                    Champ.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0089", "Mercredi")
                Case 4
                    Champ.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0090", "Jeudi")
                Case 5
                    Champ.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0091", "Vendredi")
                Case 6
                    Champ.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0092", "Samedi")
                Case 7
                    Champ.strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#0093", "Dimanche")
            End Select
            Champ.intWidth = 120
            Champ.blnVisible = True
            Champ.blnColonneRelation = True
            Champ.datColonneRelation = _oPlanning.dsCalendrier.JOUR_TYPE.LIB_JOUR_TYPEColumn
            Champ.strNomRelation = "JOUR_TYPE_SEMAINE_TYPE_J" + CStr(i)
            Champ.blnModifiable = False
            Champ.blnFiltreVisible = False
            Champ.typType = GetType(String)
            Champ.ZeroValue = eTextBoxZero.FirstCharacter
            Champ.blnAutoSize = False

            _tabListeColonnes.Set_Ordre_Colonne(Champ, j)
            j += 1
        Next

        Champ = _tabListeColonnes.Find(_oPlanning.dsCalendrier.SEMAINE_TYPE.CATEGORIE_SEMAINE_TYPEColumn.ColumnName)
        Champ.blnVisible = False

        ' Each of the 7 days has two flag columns, and both are hidden.
        For i = 1 To 7
            Champ = _tabListeColonnes.Find(_oPlanning.dsCalendrier.SEMAINE_TYPE.Columns("FLAG_J" + CStr(i) + "_JOUR_TYPE_ACTIF").ColumnName)
            Champ.blnVisible = False
            Champ = _tabListeColonnes.Find(_oPlanning.dsCalendrier.SEMAINE_TYPE.Columns("FLAG_J" + CStr(i) + "_HORAIRE_EXCEPTIONNEL_ACTIF").ColumnName)
            Champ.blnVisible = False
        Next

        Return True

    End Function

    ''' <summary>Localise le formulaire.</summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        ' Libellés des champs de l'entête du formulaire

        'Raccourci
        _tsEmploi.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1526", "Cas d'emploi")

        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1528", "Liste des semaines types")
    End Sub

    Protected Overrides Sub Action_Modifier(ByVal p_Dupliquer As Boolean, ByVal p_Code As Object)
        'Créer le formulaire de détail d'une semaine type
        Dim w_fsem As New frmDetailSemaineTypeV2(_oBag, _oPlanning, Nothing)

        ' In selection mode, opening a row picks the week instead of showing its detail. The
        ' caller reads it back through Code_Semaine_Selectionner.
        If (_ModeSaisie = eModeSaisie.Consultation And _blnModeSelection) Then
            'Récupérer la valeur de la semaine sélectionnée
            _strCodeSemaineSelectionnee = p_Code

            w_fsem.ClasseGestion.Decharger()
            w_fsem.Dispose()
            w_fsem = Nothing

            'Fermer le formulaire
            Me.Close()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else

            'Initialiser le contenu
            If p_Dupliquer Then
                w_fsem.Formulaire_Configurer(eModeSaisie.Duplication, p_Code)
            Else
                If _ModeSaisie <> eModeSaisie.Consultation Then
                    w_fsem.Formulaire_Configurer(eModeSaisie.Modification, p_Code)
                Else
                    w_fsem.Formulaire_Configurer(eModeSaisie.Consultation, p_Code)
                End If
            End If
            w_fsem.Categorie = 1
            'Afficher le formulaire
            If w_fsem.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                ' The planning refresh flag is raised only when the week was changed and is used
                ' in a personal calendar or year calendar. Nothing in this form resets it to
                ' False.
                If w_fsem.Donnees_Modifiees Then
                    'Vérification si la semaine type est utilisée sur les emplois personnels
                    If w_fsem.ClasseGestion.getListeCalendrierEmploi.Length > 0 OrElse w_fsem.ClasseGestion.getListeCalendrierAnneeEmploi.Length > 0 Then
                        _blnActualisePlanning = True
                    End If
                End If
                'Raffraichir la liste
                gri_Liste.Refresh()
            End If

            ' The detail form's management class is unloaded and the form disposed whether the
            ' dialog was confirmed or cancelled.
            w_fsem.ClasseGestion.Decharger()
            w_fsem.Dispose()
            w_fsem = Nothing

        End If

    End Sub

    Protected Overrides Sub Action_Nouveau()
        Dim w_frm As New frmDetailSemaineTypeV2(_oBag, _oPlanning, Nothing)

        w_frm.Categorie = 1

        'Initialiser le contenu
        w_frm.Formulaire_Configurer(eModeSaisie.Creation, "")
        'Afficher le formulaire
        If w_frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            'Raffraichir la liste
            Formulaire_Raffraichir_Liste(Nothing)
            ' After a refresh the list may have no current row, so the button is enabled only when
            ' one exists.
            _tsEmploi.Enabled = (Ligne_Courante() >= 0)

        End If

        w_frm.ClasseGestion.Decharger()
        w_frm.Dispose()
        w_frm = Nothing


    End Sub

    Protected Overrides Sub Action_Supprimer(ByVal p_Code As Object)
        'Recherche la semaine type à supprimer
        If _ClaSemaine.Charger(p_Code) Then
            'Donnée les instructions à utiliser pour supprimer la semaine type
            _ClaSemaine.Valider(-1)
            'Lanceer la suppression de la semaine type
            If _ClaSemaine.Supprimer Then
                ' The current row is cleared before the refresh, so the grid does not keep the
                ' removed row as current, and is then moved to the first row.
                gri_Liste.CurrentRowIndex = -1
                Formulaire_Raffraichir_Liste(Nothing)
                gri_Liste.CurrentRowIndex = 0
            End If
            'Décharge la classe utilisée pour la suppression
            _ClaSemaine.Decharger()
        End If

        ' This runs even when loading or deleting failed, so the button always follows the current
        ' row.
        _tsEmploi.Enabled = (Ligne_Courante() >= 0)
    End Sub

    ''' <summary>
    ''' Permet de gérer le changement de ligne sélectionnée dans la grille de résultat
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Grille_Selection_Change()
        MyBase.Grille_Selection_Change()
        ' ------------------------------------------------------------------------------'
        ' Controle des boutons à afficher ' 
        ' ---------------------------------'
        _tsEmploi.Enabled = (Ligne_Courante() >= 0)
    End Sub

    Private Sub _tsEmploi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tsEmploi.Click
        Dim ofrm As New frmCasEmploiCalendrier(_oBag, _oPlanning)

        'Tester si une ligne a été sélectionnée
        If gri_Liste.Item(gri_Liste.CurrentRowIndex, 0).ToString.Trim.Length > 0 Then
            ofrm.Formulaire_Configurer(_ModeSaisie, eTypeEmploi.Semaine_Type, gri_Liste.Item(gri_Liste.CurrentRowIndex, 0).ToString())
            ofrm.ShowDialog()
        End If

        ofrm.Dispose()
    End Sub

    ''' <summary>Sélectionner le code semaine type passé en paramètre</summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub Selection_Semaine()
        'Tester si la valeur du code semaine type est valable
        If _strCodeSemaineSelectionnee.Trim.Length > 0 Then
            Dim w_i As Integer

            For w_i = 0 To (_dv_Liste.Count - 1)
                'Rechercher le code avec la valeur donnée
                If gri_Liste.Item(w_i, 0) = _strCodeSemaineSelectionnee Then
                    'Sélectionner le code
                    gri_Liste.Select(w_i)
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Gestion des évènements de la classe de gestion"
    Private Sub w_ClaSemaine_Message(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Options As System.Windows.Forms.MessageBoxOptions, ByVal p_BouttonDefaut As System.Windows.Forms.MessageBoxDefaultButton, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _ClaSemaine.Message

        ' The management class gets the clicked button back through the ByRef p_Args, so it can
        ' branch on the user's answer.
        Dim w_Boutons As DialogResult = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon, p_BouttonDefaut, p_Options)

        p_Args.Retour = w_Boutons

    End Sub

    Private Sub w_ClaSemaine_Message_Court(ByVal p_strMessage As String, ByVal p_strTitre As String, ByVal p_Boutons As System.Windows.Forms.MessageBoxButtons, ByVal p_Icon As System.Windows.Forms.MessageBoxIcon, ByRef p_Args As AppGestionArg) Handles _ClaSemaine.Message_Court

        Dim w_Boutons As DialogResult = MessageBox.Show(Me, p_strMessage, p_strTitre, p_Boutons, p_Icon)

        p_Args.Retour = w_Boutons

    End Sub
#End Region

End Class
