Imports CalreVo.Controls.VSTreeView
Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

Public Class frmPopUpRessource


    '-------------------------------------------
    '-- VARIABLES A CHARGEMENT OBLIGATOIRE    --
    '-- utilisation du mot clé NEW            --
    '-------------------------------------------
    Private _ressourceOrigine As dsRessource.RESSOURCERow
    Public Property ressourceOrigine() As dsRessource.RESSOURCERow
        Get
            Return _ressourceOrigine
        End Get
        Set(ByVal Value As dsRessource.RESSOURCERow)
            _ressourceOrigine = Value
        End Set
    End Property

    Private _elementOrigine As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow
    Public Property elementOrigine() As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow
        Get
            Return _elementOrigine
        End Get
        Set(ByVal Value As dsConfigElementTechnique.CONFIG_ELEMENT_TECHNIQUERow)
            _elementOrigine = Value
        End Set
    End Property

    ''' <summary>
    ''' Afficher ou non le panneau de filtres (et activer la gestion des réglages et cadences)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Affiche_Panel_Filtres() As Boolean
        Set(ByVal value As Boolean)
            ' This setter also switches the form into cadence/setup mode. Setting
            ' Gestion_Reglages_Cadence alone leaves the filter panel hidden.
            _blnGestion_Reglage_Cadence = value
            Me.pnl_Filtre_Copie.Visible = value
        End Set
        Get
            ' Visible reads False until the form itself is shown, whatever value was set.
            Return Me.pnl_Filtre_Copie.Visible
        End Get
    End Property

    Private _blnGestion_Reglage_Cadence As Boolean
    Public Property Gestion_Reglages_Cadence() As Boolean
        Get
            Return _blnGestion_Reglage_Cadence
        End Get
        Set(ByVal value As Boolean)
            _blnGestion_Reglage_Cadence = value
        End Set
    End Property

    Private _oclaActivite As claAppGestionActivite
    Public Property Activite_Ressource() As claAppGestionActivite
        Get
            Return _oclaActivite
        End Get
        Set(ByVal Value As claAppGestionActivite)
            _oclaActivite = Value
        End Set
    End Property
    '--------------------------------------------

    '-------------------------------------------
    '-- VARIABLES A DECLARER TOUJOURS         --
    '-------------------------------------------
    'VARIABLES FONCTIONNALITES----------------
    Protected _oBag As claBag
    Protected _oLocal As ClaLocalisation
    Protected _oPlanning As ClaAppPlanning
    Private _collectionCalendriersImpactes As Collection

    'VARIABLES STATUS----------------
    Private _blnFormulaireCharger As Boolean = False

    '-------------------------------------------

#Region "Propriétés"

#Region "Spécifiques"
    Public Property Titre() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property
#End Region

#End Region

#Region "Formulaire"

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()
    End Sub

    ''' <summary>
    ''' Constructeur
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_oBag As claBag, ByVal p_oPlanning As ClaAppPlanning)

        ' Cet appel est requis par le concepteur.
        Me._oBag = p_oBag
        ' The parameterless constructor leaves _oBag, _oLocal and _oPlanning unset, so only this
        ' one can localise and load data.
        Me._oLocal = p_oBag.Local
        Me._oPlanning = p_oPlanning
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Formulaire_Initialiser()
        Formulaire_Localiser()

        ' The filter panel stays hidden until Affiche_Panel_Filtres turns it on.
        Me.pnl_Filtre_Copie.Visible = False

        ' The order of these images is relied on. Index 2 marks a valid machine and index 3 a
        ' flagged one, in both trees and in the legend below.
        Me.lst_Image.Images.Add(My.Resources.Images.Box_Yellow16)
        Me.lst_Image.Images.Add(My.Resources.Images.Box_Violet16)
        Me.lst_Image.Images.Add(My.Resources.Images.Box_Blue2_16)
        Me.lst_Image.Images.Add(My.Resources.Images.Box_Red2_16)

        Me.pic_Valide.Image = Me.lst_Image.Images(2)
        Me.pic_Non_Valide.Image = Me.lst_Image.Images(3)
    End Sub

    ''' <summary>
    '''     Initialiser toutes les variables de formulaire
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Formulaire_Initialiser() As Boolean

        Return True
    End Function

    ''' <summary>
    ''' Configurer le formulaire
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Formulaire_Configurer() As Boolean

        ' Call this after setting the origin machine, the origin element or activity, and the
        ' mode. It marks the form loaded and fills the source tree.
        _blnFormulaireCharger = True

        Action_chargerRessource()
        Return True
    End Function

    ''' <summary>
    '''     Localiser le formulaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Formulaire_Localiser()

        If _oPlanning.Type_Planning = eTypePlanning.GANTT_COMBINE Then
            Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2494", "Choix machine")
        Else
            Me.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1047", "Choix ressource")
        End If

        Me.btn_copier.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1048", "Copier")
        Me.btn_fermer.Text = _oLocal.GetText(My.Resources.ID_RES, "_#0681", "Annuler")

        Me.rdo_Cadences.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2936", "Copier les cadences")
        Me.rdo_Reglages.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2937", "Copier les réglages")
        Me.rdo_Tout.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2938", "Copier tout")


        Me.lbl_Valide.Text = _oLocal.GetText(My.Resources.ID_RES, "_#3151", "Copie possible.")
        Me.lbl_Non_Valide.Text = _oLocal.GetText(My.Resources.ID_RES, "_#3152", "Copie impossible : les éléments techniques utilisés ne sont pas actifs sur cette machine de destination.")
    End Sub

#End Region

#Region "Boutons de contrôles formulaire"
    ''' <summary>
    ''' Bouton Annuler : fermeture du formulaire
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Bouton Copier
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_copier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_copier.Click
        ' The mode set at configuration decides which copy runs; both end with a success message
        ' and close the form.
        If _blnGestion_Reglage_Cadence Then
            f_Copie_ReglageCadences()
        Else
            f_Copie_MatriceTransition()
        End If
    End Sub

    ''' <summary>
    ''' Copie de la matrice de transition
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_Copie_MatriceTransition()

        ' Replaces, on each destination machine, the transitions of the origin element with those
        ' of the origin machine, and copies the origin's element row onto it.
        Dim oclaAppGestionRessource_Source As claAppGestionRessource
        Dim oclaAppGestionRessource_Dest As claAppGestionRessource
        Dim drsRessource_element_technique_tampon As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow
        Dim drsRessource_element_technique As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow
        Dim drsRessource_element_technique_copie As dsRessource.RESSOURCE_ELEMENT_TECHNIQUERow
        Dim drsMatrice_transition As dsMatriceTransition.MATRICE_TRANSITIONRow
        Dim drsMatrice_transition_copie As dsMatriceTransition.MATRICE_TRANSITIONRow
        Dim drsRessource As dsRessource.RESSOURCERow
        Dim sqlString As String
        Dim arrRessourceElementDestination As dsMatriceTransition.MATRICE_TRANSITIONRow()
        Dim arrRessourceElementOrigine As dsMatriceTransition.MATRICE_TRANSITIONRow()
        Dim blnAjoutElement As Boolean

        'instancier les variables de classe
        oclaAppGestionRessource_Source = New claAppGestionRessource(_oBag, _oPlanning)
        oclaAppGestionRessource_Dest = New claAppGestionRessource(_oBag, _oPlanning)

        'test si c'est pas le noeud racine
        If trv_destination.Nodes.Count = 0 Then
            ' An empty destination tree means nothing was chosen. The method returns without
            ' copying, without a message, and with the form still open.
            Exit Sub
        End If


        'Charger tous les Ressource_element_technique_dest de l'élèment d'origine
        sqlString = _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.COD_RESSOURCEColumn.ColumnName & " = " & SqlTools.PrepareString(_ressourceOrigine.COD_RESSOURCE)
        sqlString = sqlString & " AND "
        ' Filter expression for DataTable.Select: the string code goes through
        ' SqlTools.PrepareString and the element number is appended as is.
        sqlString = sqlString & _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.NUM_ELEMENT_TECHNIQUEColumn.ColumnName & " = " & _elementOrigine.NUM_ELEMENT_TECHNIQUE

        'rechercher les Matrices pour la Ressource_origine-Element_technique
        arrRessourceElementOrigine = _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.Select(sqlString, "", DataViewRowState.CurrentRows)

        'construction de la liste des calendriers impactés par l'ajout en cascades
        _collectionCalendriersImpactes = New Collection
        ' The source transitions were selected above, once, before any destination is cleared.
        ' CurrentRows leaves out rows already marked deleted.
        f_construireListeCalendrierImpactes(Me.trv_destination.Nodes(0))

        'charger la ressource d'origine dans la table principale des ressources
        If Not oclaAppGestionRessource_Source.Charger(_ressourceOrigine.COD_RESSOURCE) Then
            Throw New Exception("Internal error : Unable to load the source element")
        End If

        'charger toutes les matrices de transition de la Ressource_origine-Element_technique
        'si destination = Noeud terminal (scénario 1)
        For Each drsRessource In _collectionCalendriersImpactes

            'supprimer toutes les matrices de la ressource de destination
            sqlString = _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.COD_RESSOURCEColumn.ColumnName & " = " & SqlTools.PrepareString(drsRessource.COD_RESSOURCE)
            sqlString = sqlString & " AND "
            sqlString = sqlString & _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.NUM_ELEMENT_TECHNIQUEColumn.ColumnName & " = " & _elementOrigine.NUM_ELEMENT_TECHNIQUE

            arrRessourceElementDestination = _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.Select(sqlString, "", DataViewRowState.CurrentRows)
            ' The destination's existing transitions for this element are deleted before the
            ' source ones are added, so the copy replaces them rather than merging.
            For Each drsMatrice_transition In arrRessourceElementDestination
                drsMatrice_transition.Delete()
            Next

            oclaAppGestionRessource_Dest.Decharger()
            ' A failed load throws with this machine's transitions already deleted and earlier
            ' machines already copied. Nothing in this method rolls them back.
            If Not oclaAppGestionRessource_Dest.Charger(drsRessource.COD_RESSOURCE) Then
                Throw New Exception("Internal error unable the load the element : Ressource " & drsRessource.COD_RESSOURCE)
            End If

            'et remplacer par les nouvelles données source
            'si destination = Noeud terminal (scénario 1)

            'gérer l'aspect visuel des éléments techniques (ressource_element_technique)
            For Each drsRessource_element_technique In oclaAppGestionRessource_Source.Enregistrement.GetRESSOURCE_ELEMENT_TECHNIQUERows
                'rechercher les RessourceElement de la ressource d'origine
                If drsRessource_element_technique.NUM_ELEMENT_TECHNIQUE = _elementOrigine.NUM_ELEMENT_TECHNIQUE Then

                    'Rechercher si la Ressource_élement_technique de destination existe (ON TEST SI LE CHAMPS est visible UNIQUEMENT)
                    'SI ELLE EXISTE, ON CONSERVE LES DONNEE SOURCE
                    blnAjoutElement = False
                    For Each drsRessource_element_technique_tampon In oclaAppGestionRessource_Dest.Enregistrement.GetRESSOURCE_ELEMENT_TECHNIQUERows
                        If drsRessource_element_technique_tampon.NUM_ELEMENT_TECHNIQUE = _elementOrigine.NUM_ELEMENT_TECHNIQUE Then

                            ' Only a destination row flagged visible is deleted before the source
                            ' row is added.
                            If drsRessource_element_technique_tampon.FLAG_ELEMENT_TECHNIQUE_VISIBLE Then
                                drsRessource_element_technique_tampon.Delete()
                                blnAjoutElement = True
                                Exit For
                            End If

                        End If
                    Next

                    'Copier les données de la Ressource_element_technique dans les données de destination
                    drsRessource_element_technique_copie = _oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.NewRESSOURCE_ELEMENT_TECHNIQUERow
                    ' ItemArray copies every column of the source row; only COD_RESSOURCE is then
                    ' pointed at the destination.
                    drsRessource_element_technique_copie.ItemArray = drsRessource_element_technique.ItemArray
                    drsRessource_element_technique_copie.COD_RESSOURCE = oclaAppGestionRessource_Dest.Enregistrement.COD_RESSOURCE
                    _oPlanning.dsRessource.RESSOURCE_ELEMENT_TECHNIQUE.AddRESSOURCE_ELEMENT_TECHNIQUERow(drsRessource_element_technique_copie)

                    ' Only the first source row for the origin element is copied.
                    Exit For
                End If
            Next

            For Each drsMatrice_transition In arrRessourceElementOrigine
                drsMatrice_transition_copie = _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.NewMATRICE_TRANSITIONRow
                drsMatrice_transition_copie.COD_ELEMENT_TECHNIQUE_PREC = drsMatrice_transition.COD_ELEMENT_TECHNIQUE_PREC
                drsMatrice_transition_copie.COD_ELEMENT_TECHNIQUE_SUIV = drsMatrice_transition.COD_ELEMENT_TECHNIQUE_SUIV
                drsMatrice_transition_copie.DUREE_TRANSITION = drsMatrice_transition.DUREE_TRANSITION
                ' Each source transition is duplicated with only COD_RESSOURCE changed; the
                ' origin's rows are left as they are.
                drsMatrice_transition_copie.COD_RESSOURCE = drsRessource.COD_RESSOURCE
                drsMatrice_transition_copie.NUM_ELEMENT_TECHNIQUE = drsMatrice_transition.NUM_ELEMENT_TECHNIQUE
                _oPlanning.dsMatriceTransition.MATRICE_TRANSITION.Rows.Add(drsMatrice_transition_copie)
            Next
        Next

        MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#2835", "Copie réalisée avec succès"), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Me.Close()

    End Sub

    ''' <summary>
    ''' Copie des réglages et des cadences
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_Copie_ReglageCadences()

        ' Copies the activity's cadence and setup settings of the origin machine to each
        ' destination machine, limited to the part chosen by the radio buttons.
        Dim oclaAppGestionActiviteRessource_Source As claAppGestionActiviteRessource
        Dim oclaAppGestionActiviteRessource_Dest As claAppGestionActiviteRessource
        Dim drsRessource As dsRessource.RESSOURCERow

        Dim drsActivite_Ressource_Cadence_New As dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCERow
        Dim drsActivite_Ressource_Cadence_Src As dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCERow

        Dim drsActivite_Ressource_Reglage_New As dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGERow
        Dim drsActivite_Ressource_Reglage_Src As dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGERow

        'instancier les variables de classe
        oclaAppGestionActiviteRessource_Dest = New claAppGestionActiviteRessource(_oBag, _oPlanning)
        oclaAppGestionActiviteRessource_Source = New claAppGestionActiviteRessource(_oBag, _oPlanning)

        'test si c'est pas le noeud racine
        If trv_destination.Nodes.Count = 0 Then
            Exit Sub
        End If

        'Charger les données cadences et réglage de l'activité de la Ressource d'Origine
        'application d'un filtre sur la ressource est plus rapide
        If Not oclaAppGestionActiviteRessource_Source.Charger(_oclaActivite.Enregistrement.COD_ACTIVITE, _ressourceOrigine.COD_RESSOURCE) Then
            ' The source is loaded once with its cadence and setup rows, and every destination
            ' receives the same rows.
            Throw New Exception("Internal error : Unable to load the source element")
        End If

        oclaAppGestionActiviteRessource_Source.Charger_RessourceCadence()
        oclaAppGestionActiviteRessource_Source.Charger_RessourceReglage()

        'construction de la liste des calendriers impactés par l'ajout en cascades
        _collectionCalendriersImpactes = New Collection
        f_construireListeCalendrierImpactes(Me.trv_destination.Nodes(0))


        'copier les réglages et cadences vers chaque ressource de destination
        For Each drsRessource In _collectionCalendriersImpactes

            '-----------------------------------------------------
            '-- SUPPRESSION DEtoutes les DONNEES DE LA RESSOURCE --
            '--SI ON ECRASE LES VALEURS DE LA RESSOURCE           --
            '-----------------------------------------------------
            'Utilisation de l'objet classe pour bénéficier des sous procedure qui initialise les objets
            'Décharger l'objet
            oclaAppGestionActiviteRessource_Dest.Decharger()

            'Charger l'objet
            oclaAppGestionActiviteRessource_Dest.Charger(_oclaActivite.Enregistrement.COD_ACTIVITE, drsRessource.COD_RESSOURCE)

            'charger les objets associés
            oclaAppGestionActiviteRessource_Dest.Charger_RessourceCadence()
            oclaAppGestionActiviteRessource_Dest.Charger_RessourceReglage()

            'supprimer le filtre appliquée par la classe
            If Me.rdo_Tout.Checked OrElse Me.rdo_Cadences.Checked Then oclaAppGestionActiviteRessource_Dest.ActiviteCadence.Supprimer()
            If Me.rdo_Tout.Checked OrElse Me.rdo_Reglages.Checked Then oclaAppGestionActiviteRessource_Dest.ActiviteReglage.Supprimer()

            '-------------------------------
            '-- GESTION DES ENREGISTREMENTS --
            '-------------------------------
            If Me.rdo_Tout.Checked OrElse Me.rdo_Cadences.Checked Then
                'copier les données principale de l'activité
                oclaAppGestionActiviteRessource_Dest.Enregistrement.TYPE_IMPOSITION_CADENCE = oclaAppGestionActiviteRessource_Source.Enregistrement.TYPE_IMPOSITION_CADENCE
                oclaAppGestionActiviteRessource_Dest.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_1 = oclaAppGestionActiviteRessource_Source.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_1
                oclaAppGestionActiviteRessource_Dest.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_2 = oclaAppGestionActiviteRessource_Source.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_2

                ' A null optional quantity or rate in the source is not copied, so the destination
                ' keeps its own value for that field. CADENCE itself is always copied.
                If Not oclaAppGestionActiviteRessource_Source.Enregistrement.IsQUANTITE_2Null Then
                    oclaAppGestionActiviteRessource_Dest.Enregistrement.QUANTITE_2 = oclaAppGestionActiviteRessource_Source.Enregistrement.QUANTITE_2
                End If
                If Not oclaAppGestionActiviteRessource_Source.Enregistrement.IsQUANTITE_3Null Then
                    oclaAppGestionActiviteRessource_Dest.Enregistrement.QUANTITE_3 = oclaAppGestionActiviteRessource_Source.Enregistrement.QUANTITE_3
                End If
                If Not oclaAppGestionActiviteRessource_Source.Enregistrement.IsQUANTITE_4Null Then
                    oclaAppGestionActiviteRessource_Dest.Enregistrement.QUANTITE_4 = oclaAppGestionActiviteRessource_Source.Enregistrement.QUANTITE_4
                End If
                If Not oclaAppGestionActiviteRessource_Source.Enregistrement.IsQUANTITE_5Null Then
                    oclaAppGestionActiviteRessource_Dest.Enregistrement.QUANTITE_5 = oclaAppGestionActiviteRessource_Source.Enregistrement.QUANTITE_5
                End If
                If Not oclaAppGestionActiviteRessource_Source.Enregistrement.IsQUANTITE_6Null Then
                    oclaAppGestionActiviteRessource_Dest.Enregistrement.QUANTITE_6 = oclaAppGestionActiviteRessource_Source.Enregistrement.QUANTITE_6
                End If
                oclaAppGestionActiviteRessource_Dest.Enregistrement.CADENCE = oclaAppGestionActiviteRessource_Source.Enregistrement.CADENCE
                If Not oclaAppGestionActiviteRessource_Source.Enregistrement.IsCADENCE_2Null Then
                    oclaAppGestionActiviteRessource_Dest.Enregistrement.CADENCE_2 = oclaAppGestionActiviteRessource_Source.Enregistrement.CADENCE_2
                End If
                If Not oclaAppGestionActiviteRessource_Source.Enregistrement.IsCADENCE_3Null Then
                    oclaAppGestionActiviteRessource_Dest.Enregistrement.CADENCE_3 = oclaAppGestionActiviteRessource_Source.Enregistrement.CADENCE_3
                End If
                If Not oclaAppGestionActiviteRessource_Source.Enregistrement.IsCADENCE_4Null Then
                    oclaAppGestionActiviteRessource_Dest.Enregistrement.CADENCE_4 = oclaAppGestionActiviteRessource_Source.Enregistrement.CADENCE_4
                End If
                If Not oclaAppGestionActiviteRessource_Source.Enregistrement.IsCADENCE_5Null Then
                    oclaAppGestionActiviteRessource_Dest.Enregistrement.CADENCE_5 = oclaAppGestionActiviteRessource_Source.Enregistrement.CADENCE_5
                End If
                If Not oclaAppGestionActiviteRessource_Source.Enregistrement.IsCADENCE_6Null Then
                    oclaAppGestionActiviteRessource_Dest.Enregistrement.CADENCE_6 = oclaAppGestionActiviteRessource_Source.Enregistrement.CADENCE_6
                End If

                'copier tous les enregistrements de cadence depuis la tables de la base de données du planning vers l'objet cible
                For Each drsActivite_Ressource_Cadence_Src In oclaAppGestionActiviteRessource_Source.ActiviteCadence.Enregistrements()

                    'créer un nouvel enregistrement
                    drsActivite_Ressource_Cadence_New = _oPlanning.dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCE.NewACTIVITE_RESSOURCE_CADENCERow()

                    'copier les données depuis le dataset source vers les dataset cibles
                    drsActivite_Ressource_Cadence_New.ItemArray = drsActivite_Ressource_Cadence_Src.ItemArray

                    'personnaliser la nouvelle ligne avec les données cibles
                    drsActivite_Ressource_Cadence_New.COD_RESSOURCE = drsRessource.COD_RESSOURCE

                    'ajouter la nouvelle ligne dans la table cible
                    _oPlanning.dsActiviteRessourceCadence.ACTIVITE_RESSOURCE_CADENCE.AddACTIVITE_RESSOURCE_CADENCERow(drsActivite_Ressource_Cadence_New)
                Next
            End If

            If Me.rdo_Tout.Checked OrElse Me.rdo_Reglages.Checked Then
                'copier les données principale de l'activité
                oclaAppGestionActiviteRessource_Dest.Enregistrement.TYPE_IMPOSITION_DUREE_REGLAGE = oclaAppGestionActiviteRessource_Source.Enregistrement.TYPE_IMPOSITION_DUREE_REGLAGE
                oclaAppGestionActiviteRessource_Dest.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_1 = oclaAppGestionActiviteRessource_Source.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_1
                oclaAppGestionActiviteRessource_Dest.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_2 = oclaAppGestionActiviteRessource_Source.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_2
                oclaAppGestionActiviteRessource_Dest.Enregistrement.DUREE_REGLAGE = oclaAppGestionActiviteRessource_Source.Enregistrement.DUREE_REGLAGE
                ' This writes the setup duration onto the destination machine row itself, taken
                ' from the origin machine row, not from the activity record.
                drsRessource.DUREE_REGLAGE = _ressourceOrigine.DUREE_REGLAGE

                'Copier tous les enregistrements de réglage depuis la tables de la base de données du planning vers l'objet cible
                For Each drsActivite_Ressource_Reglage_Src In oclaAppGestionActiviteRessource_Source.ActiviteReglage.Enregistrements()

                    'créer un nouvel enregistrement
                    drsActivite_Ressource_Reglage_New = _oPlanning.dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE.NewACTIVITE_RESSOURCE_REGLAGERow()

                    'copier les données depuis le dataset source vers les dataset cibles
                    drsActivite_Ressource_Reglage_New.ItemArray = drsActivite_Ressource_Reglage_Src.ItemArray

                    'personnaliser la nouvelle ligne avec les données cibles
                    drsActivite_Ressource_Reglage_New.COD_RESSOURCE = drsRessource.COD_RESSOURCE

                    'ajouter la nouvelle ligne dans la table cible
                    _oPlanning.dsActiviteRessourceReglage.ACTIVITE_RESSOURCE_REGLAGE.AddACTIVITE_RESSOURCE_REGLAGERow(drsActivite_Ressource_Reglage_New)
                Next
            End If

            'injection des données en base
            If oclaAppGestionActiviteRessource_Dest.Valider Then
                ' Enregistrer runs only when Valider succeeds. The new cadence and setup rows were
                ' already added to the shared planning tables above, and a failed Valider does not
                ' remove them.
                oclaAppGestionActiviteRessource_Dest.Enregistrer()
            End If

        Next

        MessageBox.Show(Me, _oBag.Local.GetText(My.Resources.ID_RES, "_#2835", "Copie réalisée avec succès"), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Me.Close()

    End Sub

    ''' <summary>
    '''     Bouton permettant le déplacement des ressources sélectionnées sous forme de noeud TreeView
    '''     vers l'arborescence de droite (mode stock)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_ajouterNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ajouterNode.Click
        Dim lstNode(0) As TreeNode
        Dim oNode As TreeNode

        ' The placeholder stays until Array.Resize sizes the array to the selection and CopyTo
        ' overwrites it. With no selection the array becomes empty and nothing moves. Moving from
        ' a copy keeps the loop off the control's own list.
        lstNode(0) = New TreeNode

        'on bloque le redimensionnement des controles
        Me.trv_destination.BeginUpdate()
        Me.trv_Stock.BeginUpdate()

        'on prepare le nombre d'enregistrements selection
        Array.Resize(lstNode, Me.trv_Stock.SelectedNodesList.Count)

        'on copie les objects
        Me.trv_Stock.SelectedNodesList.CopyTo(lstNode)

        'on transferer les objects selectionnés
        For Each oNode In lstNode
            If Not oNode Is Nothing Then
                Me.f_deplacerNode(oNode, Me.trv_destination)
            End If
        Next


        If _blnGestion_Reglage_Cadence Then
            ' The sorter is set only in cadence/setup mode; assigning TreeViewNodeSorter re-sorts
            ' the tree.
            Me.trv_Stock.TreeViewNodeSorter = New NodeSorter
            Me.trv_destination.TreeViewNodeSorter = New NodeSorter
        End If

        'dimensionnement des graphiques
        Me.trv_Stock.EndUpdate()
        Me.trv_destination.EndUpdate()

    End Sub

    ''' <summary>
    '''     Bouton permettant le déplacement des ressources sélectionnées sous forme de noeud TreeView
    '''     vers l'arborescence de gauche (mode destination)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_retirerNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_retirerNode.Click
        Dim lstNode(0) As TreeNode
        Dim oNode As TreeNode

        ' Same snapshot of the selection as for adding; an empty selection moves nothing.
        lstNode(0) = New TreeNode

        'on bloque le redimensionnement des controles
        Me.trv_destination.BeginUpdate()
        Me.trv_Stock.BeginUpdate()

        'on prepare le nombre d'enregistrements selection
        Array.Resize(lstNode, Me.trv_destination.SelectedNodesList.Count)

        'on copie les objects
        Me.trv_destination.SelectedNodesList.CopyTo(lstNode)

        'on transferer les objects selectionnés
        For Each oNode In lstNode
            If Not oNode Is Nothing Then
                Me.f_deplacerNode(oNode, Me.trv_Stock)
            End If
        Next

        If _blnGestion_Reglage_Cadence Then
            Me.trv_Stock.TreeViewNodeSorter = New NodeSorter
            Me.trv_destination.TreeViewNodeSorter = New NodeSorter
        End If

        'dimensionnement des graphiques
        Me.trv_Stock.EndUpdate()
        Me.trv_destination.EndUpdate()
    End Sub

    ''' <summary>
    ''' Bouton pour tout ajouter
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_AjouterTout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_AjouterTout.Click
        Dim oNode As TreeNode
        If Me.trv_Stock.Nodes.Count = 0 Then Exit Sub

        'on bloque le redimensionnement des controles
        Me.trv_destination.BeginUpdate()
        Me.trv_Stock.BeginUpdate()

        'on transfert toute l'arborscence sans gestion particulière
        'on a une seule branche donc c'est le groupe racine du planning
        oNode = Me.trv_Stock.Nodes(0)
        ' Everything hangs under the single root, so moving it moves every movable machine.
        ' Flagged machines, and the groups holding them, stay behind.
        If Not oNode Is Nothing Then
            Me.f_deplacerNode(oNode, Me.trv_destination)
        End If

        If _blnGestion_Reglage_Cadence Then
            Me.trv_Stock.TreeViewNodeSorter = New NodeSorter
            Me.trv_destination.TreeViewNodeSorter = New NodeSorter
        End If

        Me.trv_Stock.EndUpdate()
        Me.trv_destination.EndUpdate()

    End Sub

    ''' <summary>
    ''' je déselectionne tout le groupe
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_RetirerTout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_RetirerTout.Click
        Dim oNode As TreeNode
        If Me.trv_destination.Nodes.Count = 0 Then Exit Sub

        'on bloque le redimensionnement des controles
        Me.trv_destination.BeginUpdate()
        Me.trv_Stock.BeginUpdate()

        'on transfert toute l'arborscence sans gestion particulière
        'on a une seule branche donc c'est le groupe racine du planning
        oNode = Me.trv_destination.Nodes(0)
        If Not oNode Is Nothing Then
            Me.f_deplacerNode(oNode, Me.trv_Stock)
        End If

        If _blnGestion_Reglage_Cadence Then
            Me.trv_Stock.TreeViewNodeSorter = New NodeSorter
            Me.trv_destination.TreeViewNodeSorter = New NodeSorter
        End If

        Me.trv_Stock.EndUpdate()
        Me.trv_destination.EndUpdate()
    End Sub

#End Region

#Region "Gestion des données"
    ''' <summary>
    ''' Charger les données ressource
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_chargerRessource()
        ' Loading waits for Formulaire_Configurer. The designer checks rdo_Tout inside
        ' InitializeComponent, which raises CheckedChanged before the origin machine, element and
        ' activity are set.
        If _blnFormulaireCharger Then
            ' The mode flag picks the list: compatible machines for the activity's cadences and
            ' setups, or all machines for the transition matrix.
            If _blnGestion_Reglage_Cadence Then
                Action_chargerRessource_Compatibles()
            Else
                Action_chargerRessource_Matrice()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Charger la liste complète des Ressources
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_chargerRessource_Matrice()
        ' Lists every machine by group, both sorted by label, and flags those on which the origin
        ' element is not active.
        Dim trnChildRoot As TreeNode
        Dim trnChild As TreeNode
        Dim trnRoot As TreeNode

        Dim oclaRessource As New claAppGestionRessource(_oBag, _oPlanning)

        Dim sqlFiltre As String
        Dim sqlTri As String
        Dim drsGroupeRessource As dsGroupeRessource.GROUPE_RESSOURCERow
        Dim drsRessource As dsRessource.RESSOURCERow
        Dim drsGroupeRessourceArray As dsGroupeRessource.GROUPE_RESSOURCERow()
        Dim drsRessourceArray As dsRessource.RESSOURCERow()

        'connexion avec les différents groupes
        sqlTri = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.LIB_GROUPE_RESSOURCEColumn.ColumnName & " ASC"
        drsGroupeRessourceArray = _oPlanning.dsGroupeRessource.GROUPE_RESSOURCE.Select("", sqlTri, DataViewRowState.CurrentRows)

        'on bloque le redimensionnement des controles
        Me.trv_Stock.BeginUpdate()

        '-- vidage arborescence --
        Me.trv_Stock.Nodes.Clear()

        '-- noeud racine --
        trnRoot = New TreeNode
        trnRoot.Tag = Nothing
        If _oPlanning.Type_Planning = eTypePlanning.GANTT_COMBINE Then
            trnRoot.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1319", "Toutes les machines")
        Else
            trnRoot.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2495", "Toutes les ressources")
        End If

        Me.trv_Stock.Nodes.Add(trnRoot)

        'on remplit l'arborescence branche par branche
        For Each drsGroupeRessource In drsGroupeRessourceArray

            '-- instancier le parent --
            trnChildRoot = New TreeNode
            trnChildRoot.Text = drsGroupeRessource.LIB_GROUPE_RESSOURCE
            trnRoot.Nodes.Add(trnChildRoot)
            trnChild = trnChildRoot
            trnChildRoot.ImageIndex = -1
            trnChildRoot.Tag = drsGroupeRessource.ORDRE
            trnChildRoot.Expand()

            '-- trier les données sur la clé de tri ---
            sqlFiltre = _oPlanning.dsRessource.RESSOURCE.COD_GROUPE_RESSOURCEColumn.ColumnName & " = " & SqlTools.PrepareString(drsGroupeRessource.COD_GROUPE_RESSOURCE)
            sqlTri = _oPlanning.dsRessource.RESSOURCE.LIB_RESSOURCEColumn.ColumnName & " ASC"
            drsRessourceArray = _oPlanning.dsRessource.RESSOURCE.Select(sqlFiltre, sqlTri, DataViewRowState.CurrentRows)
            'on classe les lignes TreeView
            For Each drsRessource In drsRessourceArray

                ' The origin machine is never listed, so it can never be a destination. As a
                ' destination, its own transitions, which are the source rows, would be deleted
                ' before being copied.
                If drsRessource.COD_RESSOURCE <> _ressourceOrigine.COD_RESSOURCE Then

                    oclaRessource.Decharger()
                    If oclaRessource.Charger(drsRessource.COD_RESSOURCE) Then
                        trnChildRoot = New TreeNode
                        trnChildRoot.Text = drsRessource.LIB_RESSOURCE
                        trnChildRoot.Tag = drsRessource
                        ' A machine is valid only if the origin element is active on it; flagged
                        ' machines stay listed but cannot be moved.
                        If oclaRessource.Test_Element_Technique_Actif(_elementOrigine.NUM_ELEMENT_TECHNIQUE) Then
                            'elément correcte         
                            trnChildRoot.ImageIndex = 2
                            trnChildRoot.SelectedImageIndex = 2
                        Else
                            'elément incorrecte
                            trnChildRoot.ImageIndex = 3
                            trnChildRoot.SelectedImageIndex = 3
                            trnChildRoot.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2836", "L'élément technique '%1' n'est pas valide pour cette machine", _elementOrigine.LABEL_ELEMENT_TECHNIQUE)
                        End If
                        trnChild.Nodes.Add(trnChildRoot)
                    Else
                        ' A machine that cannot be loaded aborts the whole fill.
                        Throw New Exception("Internal error : Unable to load the machine")
                    End If
                End If
            Next

        Next

        trnRoot.Expand()

        '--on sélectionne la racine--
        Me.trv_Stock.SelectedNode = trnRoot

        'on dimensionne le Treeview
        Me.trv_Stock.EndUpdate()
    End Sub

    ''' <summary>
    ''' Charger une liste de machine compatible par rapport à l'activité
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Action_chargerRessource_Compatibles()
        ' Lists the machines of the activity's families and flags those missing an element that
        ' the copied settings need. Flagged machines are shown but cannot be moved.
        Dim trnNode As TreeNode
        Dim trnNode_Complete As TreeNode
        Dim trnNode_Base As TreeNode

        Dim oclaAppGestionRessource As claAppGestionRessource
        Dim oclaAppGestionActiviteRessource As claAppGestionActiviteRessource
        Dim oclaAppGestionConfigElementTechnique As claAppGestionConfigElementTechnique

        Dim drsActiviteFamille As dsActivite_Famille_Ressource.ACTIVITE_FAMILLE_RESSOURCERow
        Dim drsRessource As dsActiviteRessource.ACTIVITE_RESSOURCERow
        Dim blnErreurElement As Boolean
        Dim lngElementErreur As Long

        'instancier les variables de classe
        oclaAppGestionRessource = New claAppGestionRessource(_oBag, _oPlanning)
        oclaAppGestionActiviteRessource = New claAppGestionActiviteRessource(_oBag, _oPlanning)
        blnErreurElement = False
        oclaAppGestionConfigElementTechnique = New claAppGestionConfigElementTechnique(_oBag, _oPlanning)
        oclaAppGestionConfigElementTechnique.Lecture_Seule = True

        '-- control d'erreur --
        If _oclaActivite Is Nothing Then
            ' Without an activity the tree stays empty.
            Exit Sub
        End If

        'charger la liste des familles de ressources associés à l'activité
        _oclaActivite.Charger_RessourceFamille()

        '-- noeud racine --
        trnNode_Base = New TreeNode
        trnNode_Base.Tag = Nothing
        If _oPlanning.Type_Planning = eTypePlanning.GANTT_COMBINE Then
            trnNode_Base.Text = _oLocal.GetText(My.Resources.ID_RES, "_#1319", "Toutes les machines")
        Else
            trnNode_Base.Text = _oLocal.GetText(My.Resources.ID_RES, "_#2495", "Toutes les ressources")
        End If

        ' Nodes are added without clearing trv_Stock; the radio handlers clear both trees before
        ' reloading.
        Me.trv_Stock.Nodes.Add(trnNode_Base)

        '//////////////////////////////////
        '//Création des noeuds des familles
        '//////////////////////////////////
        'on remplit l'arborescence branche par branche
        For Each drsActiviteFamille In _oclaActivite.ActiviteFamille.Enregistrements

            '-- créer les noeuds parents --
            'créer le noeud
            trnNode_Complete = New TreeNode
            trnNode_Complete.Text = drsActiviteFamille.LIB_ACTIVITE_FAMILLE_RESSOURCE
            trnNode_Complete.Tag = drsActiviteFamille.ID_ACTIVITE_FAMILLE_RESSOURCE
            trnNode_Complete.ImageIndex = -1
            trnNode_Complete.StateImageIndex = -1
            trnNode_Complete.SelectedImageIndex = -1

            'ajouter le noeud racine
            trnNode_Base.Nodes.Add(trnNode_Complete)
        Next

        '/////////////////////////////
        '// associer les ressources
        '/////////////////////////////

        'charger les données cadences et réglage de l'activité de la Ressource d'Origine
        'application d'un filtre sur la ressource est plus rapide
        If Not oclaAppGestionActiviteRessource.Charger(_oclaActivite.Enregistrement.COD_ACTIVITE, _ressourceOrigine.COD_RESSOURCE) Then
            Throw New Exception("Internal error : Unable to load the machine informations")
        End If

        'charger les caractéristiques de cadences et de réglages pour l'élément technique principal
        oclaAppGestionActiviteRessource.Charger_RessourceCadence()
        oclaAppGestionActiviteRessource.Charger_RessourceReglage()

        'filtrer les données sur l'activité principale
        _oclaActivite.ActiviteRessource.ActivitePrincipale = _oclaActivite.Enregistrement.COD_ACTIVITE

        'on remplit l'arborescence branche par branche
        For Each drsRessource In _oclaActivite.ActiviteRessource.Enregistrements
            'comparer les codes associés
            If drsRessource.COD_RESSOURCE <> _ressourceOrigine.COD_RESSOURCE Then
                '-- controler l'aspect visuel --
                For Each trnNode_Complete In trnNode_Base.Nodes
                    'si le noeud correspond a la même famille de ressource associés
                    If trnNode_Complete.Tag = drsRessource.ID_ACTIVITE_FAMILLE_RESSOURCE Then

                        ' The origin machine is skipped, as in the matrix list. Each machine goes
                        ' under the family node whose id matches its activity row, and a machine
                        ' with no matching family node is not listed. One object is unloaded and
                        ' reloaded for each machine.
                        oclaAppGestionRessource.Decharger()

                        'indiquer si la ressource est associés à tous les éléments techniques de l'activités
                        blnErreurElement = False

                        'controler que la ressource possède bien tous les éléments techniques associés à l'ACTIVITE
                        If oclaAppGestionRessource.Charger(drsRessource.COD_RESSOURCE) Then
                            trnNode = New TreeNode
                            'toute les situations sont utilisés par défaut
                            trnNode.ImageIndex = 2
                            ' Index 2 is the valid marker. Every machine starts valid and is
                            ' downgraded below if an element is missing.
                            trnNode.SelectedImageIndex = 2

                            'controler si l'element technique principale est valide pour la Ressource selectionnés
                            'On test uniquement l'Element technique associés car l'utilisateur utilise cet élément pour
                            'déterminer si un tache est ajouté. Sionon on ne prend pas en compte les cas à 2 élements.
                            'on teste uniquement si l'option est affiché.

                            'on teste que la ressource possède bien tous les éléments techniques
                            'nécessaire à la bonne configuration de l'activité
                            'controle que les éléments techniques soit actifs pour cette ressources
                            If rdo_Tout.Checked OrElse rdo_Cadences.Checked Then
                                ' The checks follow the origin's imposition types, since those are
                                ' what the copy writes. Cadence types 0 to 2 need no element. Type
                                ' 3 needs PASSAGE_1. Type 4 needs PASSAGE_1 and PASSAGE_2, and
                                ' reports the first one missing.
                                Select Case oclaAppGestionActiviteRessource.Enregistrement.TYPE_IMPOSITION_CADENCE
                                    Case 0

                                    Case 1

                                    Case 2

                                    Case 3
                                        'Test que l'élément technique principal soit actif pour la Machine
                                        If Not oclaAppGestionRessource.Test_Element_Technique_Actif(oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_1) Then
                                            blnErreurElement = True
                                            lngElementErreur = oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_1
                                        End If

                                    Case 4

                                        If Not oclaAppGestionRessource.Test_Element_Technique_Actif(oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_1) Then
                                            blnErreurElement = True
                                            lngElementErreur = oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_1
                                        ElseIf Not oclaAppGestionRessource.Test_Element_Technique_Actif(oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_2) Then
                                            blnErreurElement = True
                                            lngElementErreur = oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_PASSAGE_2
                                        End If

                                End Select
                            End If
                            'controle que les éléments techniques soit actifs pour cette ressources
                            If Not blnErreurElement Then
                                ' Setup checks run only when the cadence checks passed, so the
                                ' tooltip names a single element, the first failure. Setup types 0
                                ' and 1 need no element. Type 2 needs REGLAGE_1, and type 3 needs
                                ' REGLAGE_1 and REGLAGE_2.
                                If rdo_Tout.Checked OrElse rdo_Reglages.Checked Then
                                    Select Case oclaAppGestionActiviteRessource.Enregistrement.TYPE_IMPOSITION_DUREE_REGLAGE

                                        Case 0

                                        Case 1

                                        Case 2
                                            If Not oclaAppGestionRessource.Test_Element_Technique_Actif(oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_1) Then
                                                blnErreurElement = True
                                                lngElementErreur = oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_1
                                            End If

                                        Case 3
                                            If Not oclaAppGestionRessource.Test_Element_Technique_Actif(oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_1) Then
                                                blnErreurElement = True
                                                lngElementErreur = oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_1
                                            ElseIf Not oclaAppGestionRessource.Test_Element_Technique_Actif(oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_2) Then
                                                blnErreurElement = True
                                                lngElementErreur = oclaAppGestionActiviteRessource.Enregistrement.NUM_ELEMENT_TECHNIQUE_REGLAGE_2
                                            End If

                                    End Select
                                End If
                            End If

                            ' Index 3 flags the node, and f_deplacerNode refuses to move such
                            ' leaves. If the element label cannot be loaded, the node is flagged
                            ' without a tooltip.
                            If blnErreurElement Then
                                trnNode.ImageIndex = 3
                                trnNode.SelectedImageIndex = 3
                                'retrouver le libellé d'élémnt technique en erreur
                                If oclaAppGestionConfigElementTechnique.Charger(lngElementErreur) Then
                                    trnNode.ToolTipText = _oBag.Local.GetText(My.Resources.ID_RES, "_#2836", "L'élément technique '%1' n'est pas valide pour cette machine", oclaAppGestionConfigElementTechnique.Enregistrement.LABEL_ELEMENT_TECHNIQUE)
                                End If
                                oclaAppGestionConfigElementTechnique.Decharger()
                            End If

                            'ajouter la ressource au bon noeud
                            trnNode.Text = oclaAppGestionRessource.Enregistrement.LIB_RESSOURCE
                            ' This tag is what f_construireListeCalendrierImpactes collects and
                            ' what f_Copie_ReglageCadences reads as a RESSOURCERow.
                            trnNode.Tag = oclaAppGestionRessource.Enregistrement

                            trnNode_Complete.Nodes.Add(trnNode)

                        End If
                    End If
                Next
            End If
        Next

        'on déploie le graphique
        trnNode_Base.ExpandAll()

        '--on sélectionne la racine--
        Me.trv_Stock.SelectedNode = trnNode_Base

        'on dimensionne le Treeview
        Me.trv_Stock.EndUpdate()
    End Sub

#End Region

#Region "Méthodes d'initialisation"

    '''<summary>
    '''     Déplacer recursivement les noeuds d'un noeud à l'autre
    ''' </summary>
    ''' <param name="p_node">Noeud à insérer</param>
    ''' <param name="p_dst">Arborescence de destination</param>
    '''<remarks>
    '''</remarks>
    Private Function f_deplacerNode(ByVal p_node As TreeNode, ByRef p_dst As TreeView) As Boolean

        ' Moves p_node into p_dst and rebuilds its ancestor groups there by text. Example: stock
        ' root > "Presses" > M1 (valid), M2 (flagged), destination empty. Moving "Presses" builds
        ' nothing itself and recurses. For M1 it creates a copy of the root, then a copy of
        ' "Presses" under it, and moves M1 there. M2 stays behind, so the source "Presses" still
        ' has a child and is kept.
        Dim niveau_source As Integer
        Dim niveau As Integer
        Dim result_node As TreeNode
        Dim prec_result_node As TreeNode
        Dim result_parent As TreeNode
        Dim node As TreeNode
        Dim children As TreeNode()
        Dim count As Integer

        niveau_source = 0
        children = Nothing

        '[RECHERCHE_GROUPE_DESTINATION]'-- Rechercher le groupe dans la destination
        prec_result_node = Nothing


        '--calcul du niveau de la source----
        niveau_source = f_trouverNiveau(p_node)

        '--rechercher la présence du groupe dans la destination--    
        result_node = Nothing

        'Si on a une destinaton existante
        If p_dst.GetNodeCount(False) > 0 Then
            'Si c'est le niveau racine je ne fais pas de recherche
            If niveau_source = 0 Then
                ' Each tree has a single root, so a moved root merges into the destination root
                ' and only its children move.
                result_node = p_dst.Nodes(0)
            Else
                ' f_trouverNode starts at depth 1 on the destination root's children. It matches
                ' by text at that depth anywhere in the tree, not only under the same parent. A
                ' machine whose label already sits at its depth in the destination takes the
                ' branch below, which moves only children, so a childless machine is left where it
                ' is. Groups with the same label merge into one destination group.
                result_node = f_trouverNode(niveau_source, p_node.Text, 1, p_dst.Nodes(0))
            End If
        End If


        'si la branche n'existe pas
        If result_node Is Nothing Then
            '[CREATION_BRANCHE]
            'boucle de création des branches
            node = p_node.Parent
            While Not node Is Nothing
                ' children holds the ancestors from the immediate parent (index 0) up to the root
                ' (index count - 1). For a machine under root > group, children = {group, root}
                ' and count = 2.
                ReDim Preserve children(count)
                children(count) = node
                count = count + 1

                'passage au parent precedent
                node = node.Parent
            End While

            '--on crée toutes les branches nécessaires---
            niveau = count - 1
            ' Ancestors are rebuilt top-down, with depth count - 1 - niveau running 0, 1, and so
            ' on. With count = 2 the first pass finds or creates the root copy and the second
            ' finds or creates the group under it. prec_result_node ends on that group, the parent
            ' for the move below.
            While niveau >= 0

                '-- récupération du groupe---
                node = children(niveau)

                ' An empty destination cannot match anything, so the whole path is created,
                ' starting with a copy of the root.
                If (p_dst.GetNodeCount(False) = 0) Then
                    result_node = Nothing
                ElseIf (count - 1 - niveau) = 0 Then
                    result_node = p_dst.Nodes(0)
                Else
                    result_node = f_trouverNode(count - 1 - niveau, node.Text, 1, p_dst.Nodes(0))
                End If

                If result_node Is Nothing Then
                    'on crée le nouveau noeud
                    result_node = New TreeNode(node.Text)
                    ' The copied group keeps the source Tag, so it is still skipped when target
                    ' machines are collected.
                    result_node.Tag = node.Tag

                    'AJOUT DU NOEUD
                    'si niveau = 0 on ajoute dans la racine sinon on ajoute avec parent
                    If (count - 1 - niveau) = 0 Then
                        p_dst.Nodes.Add(result_node)
                    Else
                        ' Depth 0 is handled by the branch above, and every pass ends by setting
                        ' prec_result_node, so here it is always the parent created or found one
                        ' level up.
                        prec_result_node.Nodes.Add(result_node)
                    End If
                End If

                prec_result_node = result_node

                niveau = niveau - 1
            End While

            '[DEPLACEMENT_NOEUD]----
            '-- Déplacer les noeuds
            'si le noeud n'a aucun enfant c'est du terminal donc on déplace
            'uniquement les feuilles pas les noeuds
            'controle du type de noeud  indentifié par un tag dans notre cas
            'si NON on prévoit la suppression (par appel recurcif)

            If p_node.Nodes.Count = 0 Then

                'début test spécifique de l'application (ne déplacer que les feuilles)---------------
                If p_node.ImageIndex <> 3 Then

                    'on déplace le noeud  
                    If p_node.Parent Is Nothing Then
                        ' Only childless nodes not flagged with ImageIndex 3 get here. Flagged
                        ' machines are never moved. Any childless node counts as a leaf, including
                        ' an empty group, which is moved as a whole. A node with no parent is a
                        ' lone root and goes to the top level of p_dst.
                        p_node.Remove()
                        p_dst.Nodes.Add(p_node)
                    Else
                        p_node.Remove()
                        prec_result_node.Nodes.Add(p_node)
                    End If
                End If
            Else
                'appel recurcif sur les enfants
                'déplacement des noeuds uniquement
                node = p_node.FirstNode
                While Not node Is Nothing
                    ' The next sibling is read before the recursive call because the moved node is
                    ' removed from its parent. After that its NextNode no longer leads to the rest
                    ' of the source siblings.
                    result_parent = node
                    node = node.NextNode

                    'boucle de recursivité
                    f_deplacerNode(result_parent, p_dst)
                End While
            End If

            '[EXPAND_NOEUD]----
            'Expand du noeud destination
            result_parent = p_node.Parent
            ' After a move, p_node.Parent is the destination parent, so this expands the
            ' destination path. For a flagged leaf left behind it expands the source path instead.
            While Not result_parent Is Nothing
                result_parent.Expand()

                'passage au parent suivant
                result_parent = result_parent.Parent
            End While


            '[SUPPRESSION_BRANCHE]----
            '-- boucle de suppression des groupes sans feuille--
            '(sauf le dernier noeud ou se trouve la tache on ne le touche pas)
            'la suppression est prise en compte pour les noeuds sans ressource et autres groupes
            'avec ressource seulement
            'l'ordre de la boucle doit etre de gauche à droite(niveau 0,1,2,4,....
            'pour eviter de recalculer le nombre de noeud ----
            For niveau = 0 To count - 1
                ' Ancestors are tested from the immediate parent up to the root. A group emptied
                ' by this move is therefore removed before its own parent is tested, and the
                ' parent can then go too. A group still holding a flagged machine keeps a child
                ' and stays.
                result_parent = children(niveau)

                'si le noeud parent n'a pas de feuille
                'et que ce n'est pas une ressource avec le code COD_RESSOURCE
                'est vouile (premier champ de la cle primaire par defaut 0)
                If result_parent.GetNodeCount(False) = 0 And result_parent.ImageIndex <> 3 Then
                    result_parent.Remove()
                    'on supprime le noeud
                End If
            Next
        Else
            'le groupe existe déjà dans la destination : déplacement des enfants uniquement
            node = p_node.FirstNode
            ' The group already exists in the destination. The node itself stays in the source and
            ' only its children move, each one finding or creating its own path.
            While Not node Is Nothing
                result_parent = node
                node = node.NextNode

                'boucle de recursivité
                f_deplacerNode(result_parent, p_dst)
            End While
        End If

        Return True

    End Function

    ''' <summary>
    '''     Trouver le niveau du noeud dans l'arborescence
    ''' </summary>
    ''' <param name="p_node">Noeud à partir duquel effectuer la recherche</param>
    ''' <returns>Niveau courant de l'arborescence</returns>
    '''<remarks>
    '''     niveau courant = 0 et incrementé avec les enfants
    '''</remarks>

    Private Function f_trouverNiveau(ByRef p_node As TreeNode) As Integer
        Dim cpt As Integer
        Dim node As TreeNode

        'remonter tous les parent jusqu'au sommet
        node = p_node
        cpt = 0
        ' The root has depth 0; a machine under root > group has depth 2.
        While Not node.Parent Is Nothing
            node = node.Parent
            cpt = cpt + 1
        End While

        Return cpt

    End Function

    ''' <summary>
    '''     Trouver un noeud dans l'arborescence à un niveau donnée
    ''' </summary>
    ''' <param name="p_niveauRecherche">Niveau à chercher</param>
    ''' <param name="p_texte">Mot clé à rechercher</param>
    ''' <param name="p_niveauCourant">Niveau courant</param>
    ''' <param name="p_node">Noeud à partir duquel parcourir l'arborescence</param>
    ''' <returns>Noeud trouvé, null sinon</returns>
    '''<remarks>
    '''     Appel recursif jusqu'a ce que le niveau soit trouvé
    '''</remarks>
    Private Function f_trouverNode(ByVal p_niveauRecherche As Integer, ByVal p_texte As String, ByVal p_niveauCourant As Integer, ByVal p_node As TreeNode) As TreeNode
        ' Depth-first search. Each child of p_node sits at level p_niveauCourant and is tested
        ' there, and each subtree is searched one level deeper. The loop stops on the first child
        ' matching both level and text, or as soon as a deeper call has found one. Example:
        ' f_trouverNode(2, "M1", 1, root) walks the groups at level 1 and stops inside the first
        ' group with a child "M1".
        Dim node As TreeNode
        Dim result As TreeNode

        'Si aucun noeud, je sort !
        If p_node Is Nothing Then
            Return Nothing
        End If

        'boucle de test pour en sortir le plus faible possible
        node = p_node.FirstNode
        result = Nothing
        While Not node Is Nothing _
            AndAlso (p_niveauRecherche <> p_niveauCourant OrElse node.Text <> p_texte) _
            AndAlso result Is Nothing

            result = f_trouverNode(p_niveauRecherche, p_texte, p_niveauCourant + 1, node)
            node = node.NextNode
        End While

        'si le texte est trouvé --> retourne
        '--attention à la condition dans la boucle qui reduit le nombre d'itération
        If Not node Is Nothing AndAlso p_niveauRecherche = p_niveauCourant AndAlso node.Text = p_texte Then
            ' node is still set here only when the loop stopped on a match at this level.
            ' Otherwise it is Nothing or a later sibling, and the deeper result is returned.
            Return node
        Else
            Return result
        End If

    End Function

    '''<summary>
    '''     Construire recursivement la liste des ressources impactées
    '''</summary>
    '''<remarks>
    '''</remarks>
    Private Sub f_construireListeCalendrierImpactes(ByVal p_node As TreeNode)
        ' Collects the destination machines. Only nodes tagged with a RESSOURCERow are added. The
        ' root (Tag Nothing) and the groups (tagged with ORDRE or a family id) are walked but not
        ' added. The type test is exact, so a tag of a derived type is not collected.
        Dim node As TreeNode

        If Not p_node.Tag Is Nothing AndAlso p_node.Tag.GetType Is GetType(dsRessource.RESSOURCERow) Then
            ' No key is given, so the Collection does not reject a row added twice.
            _collectionCalendriersImpactes.Add(p_node.Tag, vbNullString, vbNullString, vbNullString)
        End If

        node = p_node.FirstNode
        While Not node Is Nothing
            f_construireListeCalendrierImpactes(node)
            node = node.NextNode
        End While

    End Sub

#End Region

#Region "Drag & Drop"

    Private Sub trv_stock_ressource_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trv_Stock.ItemDrag
        'Set the drag node and initiate the DragDrop
        'S'il y a action, on ne prend en compte que le bouton gauche
        If MouseButtons = Windows.Forms.MouseButtons.Left Then
            ' MouseButtons is the current button state, so only a left-button drag starts a move.
            DoDragDrop(e.Item, DragDropEffects.Move)
        End If
    End Sub

    Private Sub trv_stock_ressource_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trv_destination.DragEnter
        ' With autoConvert set to True, data convertible to a TreeNode is accepted as well.
        If (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True)) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub trv_resource_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trv_destination.DragDrop
        Dim DroppedNode As TreeNode

        'Test si c'est un objet de type Treenode
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            ' A dropped node goes through f_deplacerNode like the arrow buttons, so flagged
            ' machines stay in place.
            DroppedNode = e.Data.GetData("System.Windows.Forms.TreeNode")

            'debut action
            Me.f_deplacerNode(DroppedNode, Me.trv_destination)

        End If
    End Sub

    Private Sub trv_stock_ressources_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trv_destination.DragOver
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub trv_stock_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trv_Stock.DragDrop
        Dim DroppedNode As TreeNode

        'Test si c'est un objet de type Treenode
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) Then
            DroppedNode = e.Data.GetData("System.Windows.Forms.TreeNode")

            'debut action
            Me.f_deplacerNode(DroppedNode, Me.trv_Stock)
        End If

    End Sub

#End Region

#Region "Gestion des radio boutons de filtres"
    Private Sub rdo_Tout_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Tout.CheckedChanged
        ' CheckedChanged also fires on the button being unchecked, and the Checked test keeps this
        ' to one reload per switch.
        If Me.rdo_Tout.Checked Then


            'on bloque le redimensionnement des controles
            Me.trv_destination.BeginUpdate()
            Me.trv_Stock.BeginUpdate()

            'vidage de l'arborescence
            Me.trv_Stock.Nodes.Clear()
            ' Switching the filter discards the destination choice. Validity flags depend on which
            ' part is copied, so both trees are rebuilt.
            Me.trv_destination.Nodes.Clear()

            Action_chargerRessource()

            'on réaffiche le contenu
            'dimensionnement des graphiques
            Me.trv_destination.EndUpdate()
            Me.trv_Stock.EndUpdate()
        End If
    End Sub

    Private Sub rdo_Reglages_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Reglages.CheckedChanged
        If Me.rdo_Reglages.Checked Then


            'on bloque le redimensionnement des controles
            Me.trv_destination.BeginUpdate()
            Me.trv_Stock.BeginUpdate()

            'vidage de l'arborescence
            Me.trv_Stock.Nodes.Clear()
            Me.trv_destination.Nodes.Clear()

            Action_chargerRessource()

            'dimensionnement des graphiques
            Me.trv_destination.EndUpdate()
            Me.trv_Stock.EndUpdate()
        End If
    End Sub

    Private Sub rdo_Cadences_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdo_Cadences.CheckedChanged
        If Me.rdo_Cadences.Checked Then

            'on bloque le redimensionnement des controles
            Me.trv_destination.BeginUpdate()
            Me.trv_Stock.BeginUpdate()

            'vidage de l'arborescence
            Me.trv_Stock.Nodes.Clear()
            Me.trv_destination.Nodes.Clear()

            Action_chargerRessource()

            'dimensionnement des graphiques
            Me.trv_destination.EndUpdate()
            Me.trv_Stock.EndUpdate()
        End If
    End Sub

#End Region

    Private Sub frmPopUpRessource_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' KeyPreview is set on the form, so Escape reaches here even while a tree has focus.
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub
End Class
