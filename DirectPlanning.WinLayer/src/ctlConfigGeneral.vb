' Settings page where the user picks the planning type (industrial, project or service), edits the
' planning name and chooses the default phone country format. Controle_Charger copies the
' planning's type and registry values into the controls, keeps the planning and its starting type,
' and fills the country list from an XML file. While it runs, _blnChargement stops the radio
' handler from calling the container's verrouilleFormulaire. The radio handler checks each project
' or service choice against the planning as soon as it is made and reverts the radio if the change
' is refused. Controle_Sauvegarder writes the chosen type back, clears task alert data when
' switching to service and sets a calendar flag when the type changed. It then validates and
' stores the name and phone format, and returns False to stop the save.
Imports System.IO
Imports System.Xml
Imports CalreVo.Kernel
Imports CalreVo.Kernel.ClaTools.ClaError

Public Class ctlConfigGeneral
    Inherits ctlConfigBase

    ''' <summary>
    ''' Assigned only in Controle_Charger. Until then the radio handler skips all type checks.
    ''' </summary>
    Dim _oPlanning As AppLayer.ClaAppPlanning

    ''' <summary>
    ''' True while Controle_Charger sets the radios, so the CheckedChanged events that this raises
    ''' do not call verrouilleFormulaire.
    ''' </summary>
    Dim _blnChargement As Boolean

    'mémorisation du type de planning initial
    Dim _oTypeplanning As eTypePlanning

#Region "Initialisation du contrôle"
    Sub New(ByRef p_oBag As DirectPlanning.claBag)

        MyBase.New(p_oBag)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The same key "_#1547" serves as the localisation code and as the resource key for the title,
    ''' with a French fallback text.
    ''' </summary>
    Public Overrides Sub Controle_Initialiser()
        MyBase.Controle_Initialiser()
        Me._strCode_Localisation = "_#1547"
        Me._strTitre = Bag.Local.GetText(My.Resources.ID_RES, "_#1547", "Configuration générale")
    End Sub

#End Region

#Region "Localisation"
    ''' <summary>
    ''' The array passed with _#1196 and _#1198 supplies Environment.NewLine for the %1 markers in
    ''' those descriptions.
    ''' </summary>
    Protected Overrides Sub Controle_Localiser()
        MyBase.Controle_Localiser()
        Me.rdo_Type_Industrie.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1195", "Planning orienté « industrie ».")
        Me.lbl_Type_Industrie.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1196", "Ce type de planning permet de planifier une activité industrielle en donnant accès à des données techniques : %1sections ateliers, machines, quantités, cadences, temps de réglage, opérations, éléments techniques, etc. %1Les durées des tâches peuvent être calculées automatiquement selon ces données.", {Environment.NewLine})
        Me.rdo_Type_Projet.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1197", "Planning orienté « projet ».")
        Me.lbl_Type_Projet.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1198", "Ce type de planning permet de planifier une activité non industrielle de type « projet », comme un projet marketing, un projet de développement informatique, un planning de construction BTP, etc.%1Tout comme dans le mode industrie une aide à la planification permet d'optimiser le positionnement des tâches.", {Environment.NewLine})
        Me.rdo_Type_Service.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1199", "Planning orienté « service ».")
        Me.lbl_Type_Service.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1200", "Ce type de planning permet de gérer des plannings plus simples. Il est adapté à la planification de ressources humaines, de salles, de véhicules , etc. ")
        Me.txt_Nom_Planning.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1201", "Nom du planning")
        Me.ln_Generale.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1202", "Caractéristiques générales du planning")
        Me.lbl_Typologie.Text = Bag.Local.GetText(My.Resources.ID_RES, "_#1203", "Typologie de planning :")
        Me.cbo_Pays_Telephone.LabelText = Bag.Local.GetText(My.Resources.ID_RES, "_#1204", "Format téléphonique par défaut : ")
    End Sub
#End Region

#Region "Chargement / Sauvegarde"
    ''' <summary>
    ''' Checking a radio here raises the radio handler. On a first load _oPlanning is still Nothing
    ''' at that point, so no type check runs.
    ''' </summary>
    Public Overrides Function Controle_Charger(ByRef p_oPlanning As AppLayer.ClaAppPlanning) As Boolean

        _blnChargement = True

        ' A type outside these three cases leaves the radios as they were.
        Select Case p_oPlanning.Type_Planning
            Case eTypePlanning.Industriel
                rdo_Type_Industrie.Checked = True
            Case eTypePlanning.Projet
                rdo_Type_Projet.Checked = True
            Case eTypePlanning.Service
                rdo_Type_Service.Checked = True
        End Select

        ' activation selon le type de produit
        Select Case Bag.Licence.Global.Type_Offre
            ' The licence offer limits the choices. The DirectPlanning offer disables industrial.
            ' The Service offer disables industrial and project, leaving only service. Any other
            ' offer leaves all three enabled.
            Case AppLayer.eTypeOffre.DirectPlanning
                rdo_Type_Industrie.Enabled = False
            Case AppLayer.eTypeOffre.Service
                rdo_Type_Industrie.Enabled = False
                rdo_Type_Projet.Enabled = False
        End Select

        ' nom du planning
        Me.txt_Nom_Planning.BoxText = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.Nom)

        ' conserv la référence du plannig
        Me._oPlanning = p_oPlanning

        ' Charg tous les pays dans la combobox
        Call f_Charger_Liste_Telephone()

        ' Format tlphonique par dfaut
        Me.cbo_Pays_Telephone.SelectedKey = p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.General, eCleSysRegistre_General.General_Pays_Telephone)

        'conservation du type de planning de dpart
        _oTypeplanning = p_oPlanning.Type_Planning

        _blnChargement = False

        Return True

    End Function

    ''' <summary>
    ''' The type is written before the name is validated, so a False return for a bad name still
    ''' leaves the new type on the planning.
    ''' </summary>
    Public Overrides Function Controle_Sauvegarder(ByRef p_oPlanning As AppLayer.ClaAppPlanning) As Boolean

        'Si changement de type d'industrie
        If Me.rdo_Type_Projet.Checked = True Then
            p_oPlanning.Type_Planning = eTypePlanning.Projet
        ElseIf Me.rdo_Type_Industrie.Checked = True Then
            p_oPlanning.Type_Planning = eTypePlanning.Industriel
        Else
            ' Runs only when the type recorded at load differs from the planning's current type.
            ' Every current task row loses its cycle and task alert numbers and its earliest and
            ' latest dates, and alerts are then recomputed.
            If _oTypeplanning <> p_oPlanning.Type_Planning Then
                'raz des alertes de cycle cration des alertes
                Dim oRowTache As dsTache1.TACHERow
                ' An empty filter and sort with CurrentRows returns every row that is not deleted.
                For Each oRowTache In _oPlanning.dsTache.TACHE.Select("", "", DataViewRowState.CurrentRows)
                    oRowTache.NUM_ALERTE_CYCLE = 0
                    oRowTache.NUM_ALERTE_TACHE = 0
                    oRowTache.SetDATE_DEBUT_PLUS_TOT_REELLENull()
                    oRowTache.SetDATE_DEBUT_PLUS_TOT_CALCULEENull()
                    oRowTache.SetDATE_DEBUT_PLUS_TOT_SAISIENull()
                    oRowTache.SetDATE_FIN_PLUS_TARD_SAISIENull()
                    oRowTache.SetDATE_FIN_PLUS_TARD_CALCULEENull()
                    oRowTache.SetDATE_FIN_AU_PLUS_TARD_REELLENull()
                Next
                _oPlanning.IndusTache_Actualise_Alertes()
            End If
            p_oPlanning.Type_Planning = eTypePlanning.Service
        End If

        'Si changement de type d'industrie : raz des cadences pour les nouvelles tches crees : non pris en compte ici mais dans IndusTache_Creer
        If _oTypeplanning <> p_oPlanning.Type_Planning Then

            'rcup dsCalendrier afin de choisir la faction qui sera utilise par dfaut : matin celle-ci doit tre active
            Dim odtJourType As dsCalendrier.JOUR_TYPEDataTable = p_oPlanning.dsCalendrier.JOUR_TYPE
            ' The filter ORs the three shift-active columns, so a count of zero means no day type
            ' has a morning, afternoon or night shift active. Example: switching from Industriel
            ' to Projet with every shift flag false stores True, and switching to Service stores
            ' False.
            If odtJourType.Select(p_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_APRESMIDI_ACTIVEColumn.ColumnName & " OR " & p_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_MATIN_ACTIVEColumn.ColumnName & " OR " & p_oPlanning.dsCalendrier.JOUR_TYPE.FLAG_FACTION_NUIT_ACTIVEColumn.ColumnName, "", DataViewRowState.CurrentRows).Length = 0 Then
                If p_oPlanning.Type_Planning = eTypePlanning.Service Then
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Calendrier, eSousChapitreSysRegistre_General.CurrentCalendrier, eCleSysRegistre_Calendrier.Planning_Update_Checkboxes, False)
                Else
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Calendrier, eSousChapitreSysRegistre_General.CurrentCalendrier, eCleSysRegistre_Calendrier.Planning_Update_Checkboxes, True)
                End If
            End If

        End If

        Me.txt_Nom_Planning.Validate()
        ' Two checks run in order: Valide_Fichier must accept the name, then the name must not be
        ' empty. Each failure shows an error and returns False before the name or phone format is
        ' written.
        If CalreVo.Tools.Divers.Valide_Fichier(Me.txt_Nom_Planning.BoxText) = False Then
            MessageBox.Show(Me.ParentForm, Bag.Local.GetText(My.Resources.ID_RES, "_#1205", "Le nom du planning contient des caractères invalides."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            If Me.txt_Nom_Planning.BoxText.Length = 0 Then
                MessageBox.Show(Me.ParentForm, Bag.Local.GetText(My.Resources.ID_RES, "_#1206", "Le nom du planning ne peut pas être vide."), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else

                p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Information, eSousChapitreSysRegistre_Information.Base, eCleSysRegistre_Information_Base.Nom, Me.txt_Nom_Planning.BoxText)

                ' Format tlphonique par dfaut
                If Not Me.cbo_Pays_Telephone.SelectedKey Is Nothing Then
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.General, eCleSysRegistre_General.General_Pays_Telephone, Me.cbo_Pays_Telephone.SelectedKey)
                Else
                    p_oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.General, eSousChapitreSysRegistre_General.General, eCleSysRegistre_General.General_Pays_Telephone, "FR")
                End If
                Return True
            End If
        End If

    End Function
#End Region

#Region "Les rdo okokok"
    ''' <summary>
    ''' Handles only the project and service radios. Checking the industrial radio unchecks one of
    ''' them, which raises this event. One click usually runs the handler twice: once for the radio
    ''' that clears and once for the radio that becomes checked.
    ''' </summary>
    Private Sub rdo_Type_Service_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles rdo_Type_Projet.CheckedChanged, rdo_Type_Service.CheckedChanged

        Dim strMsg As String

        ' Before the first load there is no planning to check against.
        If Not Me._oPlanning Is Nothing Then
            'Si changement de type d'industrie
            If Me.rdo_Type_Projet.Checked = True Then
                ' When Controle_Changement_Type refuses, the user is warned and the radio for the
                ' planning's current type is checked again. That re-entry runs this handler once
                ' more with the restored choice.
                If Me._oPlanning.Controle_Changement_Type(eTypePlanning.Projet) = False Then
                    strMsg = Bag.Local.GetText(My.Resources.ID_RES, "_#1207", "Attention la modification n'est pas possible car il existe des éléments non gérés par le type de planning que vous avez sélectionné.%/Ces éléments peuvent être des quantités, temps de réglage ou de passage réalisés, des états d'avancement, temps de transition et des éléments techniques.")
                    MessageBox.Show(Me.ParentForm, strMsg, "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Select Case Me._oPlanning.Type_Planning
                        Case eTypePlanning.Industriel
                            Me.rdo_Type_Industrie.Checked = True
                        Case eTypePlanning.Projet
                            Me.rdo_Type_Projet.Checked = True
                        Case eTypePlanning.Service
                            Me.rdo_Type_Service.Checked = True
                    End Select
                Else
                    Me._oPlanning.Type_Planning = eTypePlanning.Projet
                End If

            ElseIf Me.rdo_Type_Service.Checked = True Then
                If Me._oPlanning.Controle_Changement_Type(eTypePlanning.Service) = False Then
                    strMsg = Bag.Local.GetText(My.Resources.ID_RES, "_#1207", "Attention la modification n'est pas possible car il existe des éléments non gérés par le type de planning que vous avez sélectionné.%/Ces éléments peuvent être des quantités, temps de réglage ou de passage réalisés, des états d'avancement, temps de transition et des éléments techniques.")
                    MessageBox.Show(Me.ParentForm, strMsg, "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Select Case Me._oPlanning.Type_Planning
                        Case eTypePlanning.Industriel
                            Me.rdo_Type_Industrie.Checked = True
                        Case eTypePlanning.Projet
                            Me.rdo_Type_Projet.Checked = True
                        Case eTypePlanning.Service
                            Me.rdo_Type_Service.Checked = True
                    End Select
                Else
                    Me._oPlanning.Type_Planning = eTypePlanning.Service
                End If
            Else
                ' Reached when neither project nor service is checked. Industrial is applied
                ' without calling Controle_Changement_Type.
                Me._oPlanning.Type_Planning = eTypePlanning.Industriel
            End If
        End If

        ' After loading, the container receives the checked state of the radio that matches the
        ' planning's current type. Example: type Projet with rdo_Type_Projet checked passes True.
        ' The call reads _oPlanning without the Nothing guard above.
        If Not Me._blnChargement Then
            'verrouillage / dverrouillage formulaire
            Select Case Me._oPlanning.Type_Planning
                Case eTypePlanning.Industriel
                    Formulaire_Conteneur.verrouilleFormulaire(Me.rdo_Type_Industrie.Checked)
                Case eTypePlanning.Projet
                    Formulaire_Conteneur.verrouilleFormulaire(Me.rdo_Type_Projet.Checked)
                Case eTypePlanning.Service
                    Formulaire_Conteneur.verrouilleFormulaire(Me.rdo_Type_Service.Checked)
            End Select
        End If

    End Sub
#End Region

#Region "Liste pays"
    ''' <summary>
    ''' Reads Xml\phone.xml under the application folder. If the file is missing, the list stays
    ''' empty after ClearKeys. The file is walked on three levels: document children, their child
    ''' elements, and grandchildren named cod_pays or lib_pays. Each second-level element becomes
    ''' one entry, with lib_pays as the shown text and cod_pays as the key.
    ''' </summary>
    Private Sub f_Charger_Liste_Telephone()

        Dim odomDocument As New XmlDocument
        Dim oNode As XmlNode
        Dim oElement As XmlElement, oSousElement As XmlElement
        Dim strCodPays As String
        Dim strLibPays As String

        Me.cbo_Pays_Telephone.ClearKeys()

        ' Ouvre le fichier Xml
        If File.Exists(My.Application.Info.DirectoryPath & "\Xml\phone.xml") Then

            ' With no resolver, external resources referenced by the file, such as DTDs, are not
            ' fetched during Load.
            odomDocument.XmlResolver = Nothing
            odomDocument.Load(My.Application.Info.DirectoryPath & "\Xml\phone.xml")

            ' Pour chaque lment
            For Each oNode In odomDocument.ChildNodes

                strCodPays = String.Empty
                strLibPays = String.Empty

                ' Pour chaque sous lment
                For Each oElement In oNode.ChildNodes

                    ' Reset for each element so a code or label from the previous entry cannot
                    ' carry over.
                    strCodPays = String.Empty
                    strLibPays = String.Empty

                    ' rcupre la zone second langue
                    For Each oSousElement In oElement.ChildNodes

                        ' Si c'est le code pays
                        If oSousElement.Name = "cod_pays" Then
                            strCodPays = oSousElement.InnerText
                        Else
                            ' Si c'est le lib pays
                            If oSousElement.Name = "lib_pays" Then
                                strLibPays = oSousElement.InnerText
                            End If
                        End If
                    Next oSousElement

                    ' Si on a un code et lib pays, alors on l'ajout.
                    If strCodPays.Trim.Length > 0 And strLibPays.Trim.Length > 0 Then
                        Me.cbo_Pays_Telephone.AddKey(strLibPays, strCodPays)
                    End If

                Next oElement

            Next oNode

        End If
    End Sub

#End Region

End Class
