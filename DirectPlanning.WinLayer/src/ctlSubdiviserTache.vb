' Shows and edits a task's duration figures (setting, pass and total), each as a forecast value
' and a planned value read from a claAppGestionTache. Controle_Configurer must run first: it
' stores the management object, bag and planning, lays out and labels the boxes, then loads the
' values. After that the management object drives refreshes through its Actualise_Affichage event,
' passing flags that say what changed. User edits go back to it when a box is validated or its
' check box toggles, and pass edits also raise Change_Passage. In accessory planning the setting
' box and actualised column are hidden and two boxes show pass durations only.
Imports DirectPlanning.AppLayer

Public Class ctlSubdiviserTache

    ' déclaration variable
    Private _oBag As claBag
    ''' <summary>
    ''' Stays Nothing until Controle_Configurer runs, so layout and loading before then skip every
    ''' planning-dependent branch.
    ''' </summary>
    Private _oPlanning As ClaAppPlanning
    ''' <summary>
    ''' WithEvents, so assigning another object moves the Actualise_Affichage subscription to it.
    ''' </summary>
    Private WithEvents _oClasseGestion As claAppGestionTache
    Private _blnReadonly As Boolean = False
    Private _blnAfficheActualiser As Boolean = True
    ''' <summary>
    ''' Set once the accessory relocation has run, so repeated layout passes do not shift the boxes
    ''' again.
    ''' </summary>
    Private _blnDeplacement As Boolean = False

#Region " Evènement "

    ''' <summary>
    ''' Raised before the new pass value or imposition flag is written to the management object, so
    ''' a handler still reads the previous value there.
    ''' </summary>
    Public Event Change_Passage(ByVal sender As Object, ByVal e As EventArgs)

#End Region

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Forms.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

#Region " Gestion "

    ''' <summary>
    ''' Replacing the object re-subscribes its refresh event but does not reload the displayed
    ''' values; Controle_Configurer does that.
    ''' </summary>
    Public Property ClasseGestion() As claAppGestionTache
        Get
            Return _oClasseGestion
        End Get
        Set(ByVal Value As claAppGestionTache)
            _oClasseGestion = Value
        End Set
    End Property

#End Region

#Region " Propriètés "

    ReadOnly Property Duree_Passage_Prevue() As Integer
        Get
            ' Reads the box rather than the management object, so it returns whatever the box
            ' currently holds, even before validation pushes it back.
            Return tps_Passage.Valeur
        End Get
    End Property

    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
     Public Property [ReadOnly]() As Boolean
        Get
            Return _blnReadonly
        End Get
        Set(ByVal Value As Boolean)
            ' Before Controle_Configurer the management object is Nothing, so the relayout changes
            ' nothing visible.
            _blnReadonly = Value
            ' reset l'affcichage
            Controle_Agencer()
        End Set
    End Property


    <System.ComponentModel.Browsable(True), _
     System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
      Public Property Affiche_Actualiser() As Boolean
        Get
            Return _blnAfficheActualiser
        End Get
        Set(ByVal Value As Boolean)
            ' In accessory planning the next layout pass forces this back to False, whatever was
            ' set here.
            _blnAfficheActualiser = Value
            ' reset l'affcichage
            Controle_Agencer()
        End Set
    End Property

#End Region

#Region " Controle "

    ''' <summary>
    ''' Expects a non-Nothing management object: the loading below reads its durations without
    ''' checking.
    ''' </summary>
    Public Sub Controle_Configurer(ByRef p_oClasseGestion As claAppGestionTache, ByRef p_oBag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning)

        ' charge les infos

        _oClasseGestion = p_oClasseGestion
        _oBag = p_oBag
        _oPlanning = p_oPlanning

        Controle_Agencer()

        ' Affectation des libellés
        Call Controle_Localiser()

        Controle_Agencer()


        ' In accessory mode the total box holds the planned pass duration, not a total. Example:
        ' forecast pass 30, planned pass 45 gives 30 in the pass box and 45 in the total box.
        If Not _oPlanning Is Nothing AndAlso _oPlanning.Type_Planning = eTypePlanning.Planning_Accessoire Then

            tps_Passage.Valeur = _oClasseGestion.Duree_Passage_Prevue
            tps_Total.Valeur = _oClasseGestion.Duree_Passage_Planifie

        Else
            ' charge les données

            ' Actualisée

            tps_Reglage_Actualise.Valeur = _oClasseGestion.Duree_Reglage_Planifie
            tps_Passage_Actualise.Valeur = _oClasseGestion.Duree_Passage_Planifie
            tps_Total_Actualise.Valeur = _oClasseGestion.Duree_Total_Planifie

            ' Prévue
            tps_Reglage.Valeur = _oClasseGestion.Duree_Reglage_Prevue
            tps_Passage.Valeur = _oClasseGestion.Duree_Passage_Prevue
            tps_Total.Valeur = _oClasseGestion.Duree_Total_Prevue
        End If

    End Sub

    Private Sub Controle_Agencer()

        If Not _oPlanning Is Nothing AndAlso _oPlanning.Type_Planning = eTypePlanning.Planning_Accessoire Then
            ' cacher la partie actualisée

            _blnAfficheActualiser = False

            ' Without this guard a second pass would copy the pass box's new location, already the
            ' setting box's, onto the total box and stack the two.
            If _blnDeplacement = False Then
                _blnDeplacement = True
                tps_Total.Location = tps_Passage.Location
                tps_Passage.Location = tps_Reglage.Location

                ' The prevu panel takes the whole control width because the actualised column is
                ' no longer shown beside it.
                pnl_Prevu.Width = Me.Width

                tps_Total.Width = pnl_Prevu.Width
                tps_Passage.Width = pnl_Prevu.Width
                tps_Total.BoxLeft = 140
                tps_Passage.BoxLeft = 140
            End If


            lbl_Duree_Prevu.Visible = False
            lbl_Duree_Actualisee.Visible = False

            tps_Reglage.Visible = False

            tps_Passage.Visible = True

        End If

        ' Everything below applies only once a management object is attached; the accessory block
        ' above runs whenever the planning is accessory.
        If Not _oClasseGestion Is Nothing Then
            ' si controle actif  uniquement 

            tps_Reglage.ReadOnly = False
            tps_Reglage.CheckBoxVisible = _oClasseGestion.Active_Impose_Duree_Reglage_Prevue
            tps_Reglage.CheckState = _oClasseGestion.Imposer_Duree_Reglage_Prevue
            tps_Reglage.ReadOnly = False

            If _oPlanning.ModeSaisie = eModeSaisie.Saisie_De_Mission Or _blnReadonly = True Then
                tps_Reglage.ReadOnly = True
            End If

            ' passage 

            tps_Passage.ReadOnly = False
            tps_Passage.CheckBoxVisible = _oClasseGestion.Active_Impose_Duree_Passage_Prevue
            tps_Passage.CheckState = _oClasseGestion.Imposer_Duree_Passage_Prevue
            tps_Passage.ReadOnly = False




            If _oPlanning.ModeSaisie = eModeSaisie.Saisie_De_Mission Or _blnReadonly = True Then
                tps_Passage.ReadOnly = True
            End If


            ' The actualised column is also hidden when the planned total equals the forecast
            ' total, since it would show the same figures. Otherwise these boxes are shown again.
            If _blnAfficheActualiser = False OrElse ClasseGestion.Duree_Total_Prevue = ClasseGestion.Duree_Total_Planifie Then
                lbl_Duree_Actualisee.Visible = False

                tps_Passage_Actualise.Visible = False
                tps_Reglage_Actualise.Visible = False
                tps_Total_Actualise.Visible = False
            Else
                lbl_Duree_Actualisee.Visible = True

                tps_Passage_Actualise.Visible = True
                tps_Reglage_Actualise.Visible = True
                tps_Total_Actualise.Visible = True
            End If

        End If
    End Sub

    Private Sub Controle_Localiser()

        ' Labels follow the same accessory split as the layout, so accessory mode labels only the
        ' pass and total boxes.
        If Not _oPlanning Is Nothing AndAlso _oPlanning.Type_Planning = eTypePlanning.Planning_Accessoire Then
            ' Durée entiere
            tps_Passage.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1311", "Durée prévue")
            tps_Total.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1312", "Durée actualisée")
            lbl_Duree.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0650", "Durée")
        Else
            ' Durée entiere
            tps_Reglage.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1313", "Réglage")
            tps_Passage.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1314", "Passage")
            tps_Total.LabelText = _oBag.Local.GetText(My.Resources.ID_RES, "_#1315", "Total")
            lbl_Duree.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0650", "Durée")

            ' Durée Prévue
            lbl_Duree_Prevu.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1316", "Prévue")

            ' Durée Actualisée
            lbl_Duree_Actualisee.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1317", "Actualisée")
        End If


    End Sub

    Private Sub Controle_Actualiser(ByVal p_Type As eTypeActualisation)

        ' When read-only, refresh requests are ignored entirely, including relayouts, so displayed
        ' values stay as last loaded.
        If _blnReadonly = True Then Exit Sub

        ' Données modifiées structure

        If (p_Type And (eTypeActualisation.Type_Fiche Or eTypeActualisation.Type_Niveau Or eTypeActualisation.Type_Statut Or eTypeActualisation.Type_Structure)) <> 0 Then
            ' on réinitialise l'ensemble de l'affichage
            Controle_Agencer()
        End If

        ' The flags combine, so one call can run several blocks. Example: Type_Actualise Or
        ' Type_Prevu refreshes both columns; in accessory mode both blocks write the same two
        ' values.
        If (p_Type And eTypeActualisation.Type_Actualise) <> 0 Then
            If Not _oPlanning Is Nothing AndAlso _oPlanning.Type_Planning = eTypePlanning.Planning_Accessoire Then
                tps_Passage.Valeur = _oClasseGestion.Duree_Passage_Prevue
                tps_Total.Valeur = _oClasseGestion.Duree_Passage_Planifie
            Else
                ' charge les données
                ' Actualisée

                tps_Reglage_Actualise.Valeur = _oClasseGestion.Duree_Reglage_Planifie
                tps_Passage_Actualise.Valeur = _oClasseGestion.Duree_Passage_Planifie
                tps_Total_Actualise.Valeur = _oClasseGestion.Duree_Total_Planifie
            End If
        End If

        If (p_Type And eTypeActualisation.Type_Prevu) <> 0 Then

            If Not _oPlanning Is Nothing AndAlso _oPlanning.Type_Planning = eTypePlanning.Planning_Accessoire Then
                tps_Passage.Valeur = _oClasseGestion.Duree_Passage_Prevue
                tps_Total.Valeur = _oClasseGestion.Duree_Passage_Planifie
            Else
                ' charge les données
                ' Prévue
                tps_Reglage.Valeur = _oClasseGestion.Duree_Reglage_Prevue
                tps_Passage.Valeur = _oClasseGestion.Duree_Passage_Prevue
                tps_Total.Valeur = _oClasseGestion.Duree_Total_Prevue
            End If
        End If


    End Sub

#End Region

#Region " Actualisation des interfaces "

    ''' <summary>
    ''' Routes every refresh request from the management object into Controle_Actualiser with its
    ''' flags unchanged.
    ''' </summary>
    Private Sub _oClassGestion_Actualise_Affichage(ByRef sender As Object, ByVal eType As eTypeActualisation) Handles _oClasseGestion.Actualise_Affichage

        Call Me.Controle_Actualiser(eType)

    End Sub

#End Region

#Region " Gestion des evènements "

    Private Sub tps_Reglage_CheckChange(ByRef sender As Object, ByVal e As System.EventArgs) Handles tps_Reglage.CheckChange
        ' Unlike the pass box, this writes on every toggle and raises no event.
        ClasseGestion.Imposer_Duree_Reglage_Prevue = tps_Reglage.CheckState
    End Sub

    ''' <summary>
    ''' Validated fires only after the box loses focus and validation succeeds, so typed values
    ''' reach the management object only then.
    ''' </summary>
    Private Sub tps_Reglage_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tps_Reglage.Validated
        ClasseGestion.Duree_Reglage_Prevue = CInt(tps_Reglage.Valeur)
    End Sub

    Private Sub tps_Passage_CheckChange(ByRef sender As Object, ByVal e As System.EventArgs) Handles tps_Passage.CheckChange
        ' Comparing first means Change_Passage fires only on a real change of imposition state,
        ' not when the box merely echoes the stored state.
        If ClasseGestion.Imposer_Duree_Passage_Prevue <> tps_Passage.CheckState Then
            RaiseEvent Change_Passage(Me, EventArgs.Empty)
            ClasseGestion.Imposer_Duree_Passage_Prevue = tps_Passage.CheckState
        End If
    End Sub

    Private Sub tps_Passage_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tps_Passage.Validated

        ' Changement de donnees
        If ClasseGestion.Duree_Passage_Prevue <> tps_Passage.Valeur Then
            RaiseEvent Change_Passage(Me, EventArgs.Empty)

            ' The event above is raised before this assignment; moving it after would let
            ' listeners see the new value already stored.
            ClasseGestion.Duree_Passage_Prevue = CType(tps_Passage.Valeur, Integer)

        End If

    End Sub

#End Region

End Class
