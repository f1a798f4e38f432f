' Prepares Gantt chart data for tasks, lays out the chart's layers from the active display
' settings, and handles task selection, centring and constraint date lines. The Node_Set* methods
' write task values into fixed data-field indices of a node or a raw data array.
' Xgantt_Configurer_Layers binds layers to those same indices: text at 11–15, line colours at
' 17–21, alert at 23–24 and lock at 25. Clicking a task runs Xgantt_Clic_Tache, then
' Xgantt_After_Clic_Tache and Xgantt_Changer_Node_Courant, and finally
' Xgantt_Nouvelle_Selection_Nodes, which raises the selection events and refreshes links and date
' lines. These methods share _NodeCurr, _TacheCurr, _NodeColMarked and _NodeOrder.
Imports NETRONIC.XGantt
Imports DirectPlanning.AppLayer
Imports DPAppData
Imports VSData10
Imports NETRONIC.XGantt.VcWorkTime
Imports VSOrdo3
Imports VSOrdo3.Ordonnancement
Imports VSOrdo3.VariablesOrdo
Imports System.Data.SqlClient


Partial Public Class frmGantt
    Inherits DirectPlanning.WinLayer.frmMDIRoot

#Region "Déclaration des Variables"

    'Panel XGantt

#End Region

#Region "Evénements Lancés"

#End Region

#Region "Constantes"

#End Region

#Region "Mise à jour des Nodes"

    ''' <summary>
    ''' Fills a node's data array with the task's display values: the main colour at index 16, five
    ''' text lines at 11–15, their colours at 17–21 and the fill colour at 22.
    ''' Xgantt_Configurer_Layers binds the task layer's text fields from 11 onward and each per-line
    ''' colour layer from 17 onward, so these indices must stay in step with it.
    ''' </summary>
    Protected Sub Node_SetAffichage(ByRef p_tab_Node As Object(), ByRef p_rowTache As dsTache1.TACHERow)

        Dim oAffichageCouleur As claStrDonnee
        Dim strCouleur As String
        Dim strs_Affichage(4, 1) As String
        Dim intI As Integer

        strCouleur = p_tab_Node(16)
        ' The colour rule is the value currently selected in the main window's colour display
        ' combo, so the result follows the user's current choice.
        oAffichageCouleur = New claStrDonnee(_frmMain.rcbAffichage_Couleur.Selected_Value)
        'Récupération de la couleur
        strCouleur = fa_Tache_GetCouleur(p_rowTache, oAffichageCouleur)
        'Ajout de la couleur dans la table des donnees
        p_tab_Node(16) = strCouleur

        'Constuction des lignes
        strs_Affichage = Chargement_Construire_Lignes_Node(p_rowTache)

        ' Row intI of the returned table holds the text in column 0 and its colour in column 1.
        ' All five rows are copied whatever the configured line count, so a two-line display still
        ' writes indices 13–15 and 19–21.
        For intI = 0 To 4
            'Mise à jour de la table des données avec le texte et la couleur des lignes
            p_tab_Node(11 + intI) = strs_Affichage(intI, 0)
            p_tab_Node(17 + intI) = strs_Affichage(intI, 1)
        Next

        ' With the transition-colour option on, index 22 takes the row's own COULEUR_TRANSITION;
        ' otherwise it repeats the main colour computed above.
        If _oFormStatus.AffichageActif.Enregistrement.FLAG_ACTIVE_COULEUR_TRANSITION Then
            p_tab_Node(22) = p_rowTache.COULEUR_TRANSITION
        Else
            p_tab_Node(22) = strCouleur
        End If

    End Sub

    ''' <summary>
    ''' Writes the lock state to data field 25 (1 locked, 0 free) and copies the progress degree to
    ''' field 27. On a live node the move mode is also set: a locked task cannot be dragged, and a
    ''' free one moves only horizontally, so a drag changes its dates but never its row.
    ''' </summary>
    Protected Sub Node_SetEtatTache(ByRef p_Node As VcNode, ByRef p_rowTache As dsTache1.TACHERow)
        If p_rowTache.FLAG_TACHE_VERROUILLEE Then
            p_Node.DataField(25) = 1
            p_Node.MoveMode = VcNodeMoveMode.vcMoveModeNo
        Else
            p_Node.DataField(25) = 0
            p_Node.MoveMode = VcNodeMoveMode.vcMoveModeHorizontalMovement
        End If
        p_Node.DataField(27) = p_rowTache.DEGRE_AVANCEMENT

    End Sub

    ''' <summary>
    ''' Writes the same fields as the VcNode overload into a raw data array; with no node object
    ''' here, the move mode is not touched.
    ''' </summary>
    Protected Sub Node_SetEtatTache(ByRef p_tab_Node As Object(), ByRef p_rowTache As dsTache1.TACHERow)
        If p_rowTache.FLAG_TACHE_VERROUILLEE Then
            p_tab_Node(25) = 1
        Else
            p_tab_Node(25) = 0
        End If
        p_tab_Node(27) = p_rowTache.DEGRE_AVANCEMENT
    End Sub

    ''' <summary>
    ''' Puts the alert text in data field 23 and the alert number in 24, or "" and -1 when nothing
    ''' is to be shown. GetAlertePrioritaire returns how many alerts apply and fills the text, the
    ''' number and the imposed-icon flag through its ByRef arguments.
    ''' </summary>
    Protected Sub Node_SetAlerte(ByRef p_Node As VcNode, ByRef p_rowTache As dsTache1.TACHERow)
        Dim strAlerte As String
        Dim intI As Integer
        Dim intNumAlerte As Integer
        Dim blnIconeImposee As Boolean

        strAlerte = ""
        intNumAlerte = -1

        blnIconeImposee = False

        intI = _oAppTache.GetAlertePrioritaire(p_rowTache, _oFormStatus.AffichageActif.Enregistrement, strAlerte, intNumAlerte, blnIconeImposee, True)

        ' With alert display on, the count decides the label. For example, three alerts give "text
        ' (+2)": the priority alert plus the number of others. A negative count matches no case
        ' and leaves fields 23 and 24 as they were.
        If _oFormStatus.AffichageAlerte Then
            Select Case intI
                Case Is = 0
                    p_Node.DataField(23) = ""
                    p_Node.DataField(24) = -1
                Case Is = 1
                    p_Node.DataField(23) = strAlerte
                    p_Node.DataField(24) = intNumAlerte
                Case Is > 1 'il y en a plusieurs
                    p_Node.DataField(23) = strAlerte & " (+" & CStr(intI - 1) & ")"
                    p_Node.DataField(24) = intNumAlerte
            End Select
        Else
            ' With alert display off, only an alert whose icon is imposed still appears, and it
            ' has no "(+n)" suffix.
            If blnIconeImposee Then
                p_Node.DataField(23) = strAlerte
                p_Node.DataField(24) = intNumAlerte
            Else
                p_Node.DataField(23) = ""
                p_Node.DataField(24) = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Array counterpart of the VcNode overload with identical rules, for node data held only as an
    ''' Object array.
    ''' </summary>
    Protected Sub Node_SetAlerte(ByRef p_tab_Node As Object(), ByRef p_rowTache As dsTache1.TACHERow)
        Dim strAlerte As String
        Dim intI As Integer
        Dim intNumAlerte As Integer
        Dim blnIconeImposee As Boolean

        strAlerte = ""
        intNumAlerte = -1

        blnIconeImposee = False

        intI = _oAppTache.GetAlertePrioritaire(p_rowTache, _oFormStatus.AffichageActif.Enregistrement, strAlerte, intNumAlerte, blnIconeImposee, True)

        If _oFormStatus.AffichageAlerte Then
            Select Case intI
                Case Is = 0
                    p_tab_Node(23) = ""
                    p_tab_Node(24) = -1
                Case Is = 1
                    p_tab_Node(23) = strAlerte
                    p_tab_Node(24) = intNumAlerte
                Case Is > 1 'il y en a plusieurs
                    p_tab_Node(23) = strAlerte & " (+" & CStr(intI - 1) & ")"
                    p_tab_Node(24) = intNumAlerte
            End Select
        Else
            If blnIconeImposee Then
                p_tab_Node(23) = strAlerte
                p_tab_Node(24) = intNumAlerte
            Else
                p_tab_Node(23) = ""
                p_tab_Node(24) = -1
            End If
        End If
    End Sub

#End Region
#Region "Xgantt"
#Region "Affichage"

    ''' <summary>
    ''' Rebuilds the chart's layers from the active display record. Each call first deletes the
    ''' colour and marker copies left by the previous call, then recreates only those the current
    ''' settings require, so it can run again whenever the settings change.
    ''' </summary>
    Protected Sub Xgantt_Configurer_Layers()
        Dim l_laytAlerte As VcLayer
        Dim l_laytAvancement As VcLayer
        Dim l_laytVerrou As VcLayer
        Dim l_laytTache As VcLayer
        Dim l_laytTransition As VcLayer
        Dim l_laytCopyMarqueurs(9) As VcLayer
        Dim l_laytCopyLigne(4) As VcLayer
        Dim l_strNomLayerCopyMarqueur As String
        Dim l_strNomLayer As String

        Dim l_ofilFiltreMarqueur As claAppgestionConfigMarqueur
        Dim l_lngHauteurTache As Integer
        Dim l_lngOffsetCentre As Integer
        Dim l_lngOffsetVerticalGroup As Integer
        Dim l_lngHauteurGroup As Integer
        Dim l_intI As Integer
        Dim l_intIndexLayerMarqueur As Integer
        Dim l_intNbLigneLayer As Integer

        l_strNomLayerCopyMarqueur = "Marqueur_1"

        ' One text line's height is the text size. The task bar is that height times the number of
        ' lines; the marker band and the alert layer are each one line tall.
        l_lngHauteurGroup = _oFormStatus.AffichageActif.Enregistrement.TAILLE_TEXTE 'MONOLIGNE
        l_intNbLigneLayer = _oFormStatus.AffichageActif.Enregistrement.NB_LIGNE_PAR_TACHE

        l_ofilFiltreMarqueur = New claAppgestionConfigMarqueur(_oBag, _oPlanning)

        l_laytTache = _obj_Gantt.LayerCollection.LayerByName(NOM_LAYER_TACHE)
        l_laytTransition = _obj_Gantt.LayerCollection.LayerByName(NOM_LAYER_TRANSITION)
        l_laytAvancement = _obj_Gantt.LayerCollection.LayerByName(NOM_LAYER_AVANCEMENT)
        l_laytVerrou = _obj_Gantt.LayerCollection.LayerByName(NOM_LAYER_VERROU)
        l_laytAlerte = _obj_Gantt.LayerCollection.LayerByName(NOM_LAYER_ALERTE)
        l_laytCopyMarqueurs(0) = _obj_Gantt.LayerCollection.LayerByName(l_strNomLayerCopyMarqueur)

        ' The task and transition layers get the same height because the transition layer overlays
        ' the task bar exactly; its offset is copied from the task layer as well.
        l_laytTache.Height = l_lngHauteurGroup * l_intNbLigneLayer
        l_laytTransition.Height = l_laytTache.Height
        l_laytCopyMarqueurs(0).Height = l_lngHauteurGroup
        l_laytAlerte.Height = l_lngHauteurGroup

        l_lngHauteurTache = l_laytCopyMarqueurs(0).Height

        ' The formulas add half of each height, so offsets place band centres. Example: text size
        ' 10, 3 lines, progress height 4 gives task height 30, marker height 10, centre offset
        ' (30+4+10)/2 = 22 and group offset -22+4+10+5 = -3. The marker band is then centred at
        ' -17, progress at -10, and the task bar at 7, spanning -8 to 22, with text line i at
        ' -3+10*i. Because these variables are Integer, an odd total is rounded.
        l_lngOffsetCentre = ((l_lngHauteurGroup * l_intNbLigneLayer + l_laytAvancement.Height + l_lngHauteurTache) / 2)
        l_lngOffsetVerticalGroup = -l_lngOffsetCentre + l_laytAvancement.Height + l_lngHauteurTache + l_lngHauteurGroup / 2

        l_laytTache.VerticalOffset = -l_lngOffsetCentre + l_lngHauteurTache + l_laytAvancement.Height + l_laytTache.Height / 2
        l_laytCopyMarqueurs(0).VerticalOffset = -l_lngOffsetCentre + l_lngHauteurTache / 2
        l_laytAvancement.VerticalOffset = -l_lngOffsetCentre + l_lngHauteurTache + l_laytAvancement.Height / 2
        ' The lock indicator sits below the marker band, moved down by 1.3 times the progress
        ' layer's height.
        l_laytVerrou.VerticalOffset = l_laytCopyMarqueurs(0).VerticalOffset + (l_laytAvancement.Height * 1.3)
        l_laytTransition.VerticalOffset = l_laytTache.VerticalOffset

        ' NUM_LIGNE_ALERTE is 1-based: a value of 1 centres the alert on the first text line, and
        ' 2 places it one line height lower.
        l_laytAlerte.VerticalOffset = l_lngOffsetVerticalGroup + l_lngHauteurGroup * (_oFormStatus.AffichageActif.Enregistrement.NUM_LIGNE_ALERTE - 1)

        If _oFormStatus.AffichageActif.Enregistrement.FLAG_ACTIVE_COULEUR_DEGRADEE Then
            l_laytTache.Pattern = VcFillPattern.vcPatternVerticalGradientUp
            l_laytTransition.Pattern = VcFillPattern.vcPatternVerticalGradientUp
        Else
            l_laytTache.Pattern = VcFillPattern.vcPatternSolid
            l_laytTransition.Pattern = VcFillPattern.vcPatternSolid
        End If

        ' Walks the collection backwards so that removing a layer does not shift indices still to
        ' be visited. Every colour-line copy is removed. Marker copies are removed unless the name
        ' ends in "1", which keeps the "Marqueur_1" layer that all marker copies are made from.
        For l_intI = _obj_Gantt.LayerCollection.Count - 1 To 0 Step -1
            l_strNomLayer = _obj_Gantt.LayerCollection.LayerByIndex(l_intI).Name
            If l_strNomLayer.StartsWith(SUFFIXE_LAYER_COULEUR) Then
                _obj_Gantt.LayerCollection.Remove(l_strNomLayer)
            ElseIf l_strNomLayer.StartsWith(SUFFIXE_LAYER_MARQUEUR) Then
                If Not l_strNomLayer.EndsWith("1") Then 'L'intégralité des layers marqueurs est traité dans l'utilisateur function
                    _obj_Gantt.LayerCollection.Remove(l_strNomLayer)
                End If
            End If
        Next

        ' Removes every text field except field 0, working from the end, so the CopyFormatField
        ' loop below rebuilds exactly one field per line.
        For l_intI = l_laytTache.Format.FormatFieldCount - 1 To 1 Step -1
            l_laytTache.Format.RemoveFormatField(l_intI)
        Next
        'On cree autant de layers d'affichage couleur que necessaire et imposés par l'utilisateurs
        For l_intI = 0 To l_intNbLigneLayer - 1
            ' Each line with an imposed colour gets its own one-line copy of the task layer,
            ' positioned on that line. Its fill comes through the colour map from data field 17+i,
            ' which Node_SetAffichage fills, and the "Map_Ligne_n" filter limits it. The array
            ' holds five copies, matching the five lines Node_SetAffichage writes.
            If _oFormStatus.AffichageActif.Enregistrement.IMPOSE_COULEUR_LAYER(l_intI + 1) Then
                l_laytCopyLigne(l_intI) = _obj_Gantt.LayerCollection.Copy(NOM_LAYER_TACHE, SUFFIXE_LAYER_COULEUR & (l_intI + 1))
                l_laytCopyLigne(l_intI).BackgroundColorMapName = MAP_COULEUR
                l_laytCopyLigne(l_intI).BackgroundColorDataFieldIndex = 17 + l_intI
                l_laytCopyLigne(l_intI).Height = l_lngHauteurGroup
                l_laytCopyLigne(l_intI).VerticalOffset = l_lngOffsetVerticalGroup + l_lngHauteurGroup * l_intI
                l_laytCopyLigne(l_intI).Pattern = VcFillPattern.vcPatternSolid
                l_laytCopyLigne(l_intI).FilterName = "Map_Ligne_" & l_intI + 1

            End If
        Next

        'On cree autant de champ de texte que de ligne par tache
        For l_intI = 1 To l_intNbLigneLayer - 1
            'Cree une nouvelle ligne par tache
            l_laytTache.Format.CopyFormatField(VcFormatFieldPosition.vcFormatFieldPositionMiddleLeft, l_intI - 1)
        Next

        For l_intI = 0 To l_intNbLigneLayer - 1

            If _oFormStatus.AffichageActif.Enregistrement.IMPOSE_COULEUR_LAYER(l_intI + 1) Then
                l_laytCopyLigne(l_intI).Format.FormatField(0).TextDataFieldIndex = 11 + l_intI
                l_laytCopyLigne(l_intI).Format.FormatField(0).Alignment = 24

                If _oFormStatus.AffichageActif.Enregistrement.NUM_LIGNE_ALERTE - 1 = l_intI Then
                    l_laytAlerte.PutInOrderAfter(l_laytCopyLigne(l_intI).Name)
                End If
            End If

            l_laytTache.Format.FormatField(l_intI).TextDataFieldIndex = 11 + l_intI
            l_laytTache.Format.FormatField(l_intI).Alignment = 24
        Next
        ' The marker layer starts hidden and becomes visible only if marker 1 is active in the
        ' loop below.
        l_laytAvancement.Visible = _oFormStatus.AffichageActif.Enregistrement.FLAG_AFFICHE_JAUGE
        l_laytVerrou.Visible = _oFormStatus.AffichageActif.Enregistrement.FLAG_AFFICHE_VERROU
        l_laytAlerte.Visible = True
        l_laytCopyMarqueurs(0).Visible = False
        For l_intI = 1 To 10
            ' A marker slot is drawn only if its configuration loads, is active and is requested
            ' by the display record. Decharger runs at the end of every pass, whether or not
            ' loading succeeded.
            If l_ofilFiltreMarqueur.Charger(l_intI) Then
                If l_ofilFiltreMarqueur.EstActif Then
                    If _oFormStatus.AffichageActif.Enregistrement.AFFICHE_MARQUEUR(l_intI) Then
                        ' And binds tighter than Or, so the test reads "I < 6 Or (I > 5 And I-5 <=
                        ' lines)". Markers 1–5 always pass; markers 6–10 pass only if their text
                        ' line exists. With 3 lines, markers 6, 7 and 8 pass and markers 9 and 10
                        ' are skipped.
                        If l_intI < 6 Or l_intI > 5 And l_intI - 5 <= l_intNbLigneLayer Then
                            l_intIndexLayerMarqueur = l_intI - 1
                            If l_intIndexLayerMarqueur = 0 Then
                                l_laytCopyMarqueurs(0).Visible = True
                            Else
                                ' Markers 2–10 are copies of the marker layer, named by marker
                                ' number. Copy k (index I-1) takes its background colour from data
                                ' field 35+k, its pattern from 45+k and its filter from the marker
                                ' number.
                                l_laytCopyMarqueurs(l_intIndexLayerMarqueur) = _obj_Gantt.LayerCollection.Copy(l_strNomLayerCopyMarqueur, SUFFIXE_LAYER_MARQUEUR & CStr(l_intI))

                                l_laytCopyMarqueurs(l_intIndexLayerMarqueur).BackgroundColorDataFieldIndex = 35 + l_intIndexLayerMarqueur
                                l_laytCopyMarqueurs(l_intIndexLayerMarqueur).PatternDataFieldIndex = 45 + l_intIndexLayerMarqueur

                                l_laytCopyMarqueurs(l_intIndexLayerMarqueur).FilterName = SUFFIXE_FILTER_MARQUEUR & CStr(l_intI)
                                ' Markers 2–5 share the marker band and read their start from data
                                ' fields 28–31, with marker 2 at 28. Markers 6–10 become right
                                ' arrows on text line I-6, so marker 7 sits on the second line.
                                ' All of them read their start from field 32 and their duration
                                ' from field 34.
                                If l_intIndexLayerMarqueur < 5 Then
                                    l_laytCopyMarqueurs(l_intIndexLayerMarqueur).VerticalOffset = l_laytCopyMarqueurs(0).VerticalOffset
                                    l_laytCopyMarqueurs(l_intIndexLayerMarqueur).StartDataFieldIndex = 28 + l_intIndexLayerMarqueur - 1
                                Else
                                    l_laytCopyMarqueurs(l_intIndexLayerMarqueur).Shape = VcLayerShape.vcLayerShapeArrowRight
                                    l_laytCopyMarqueurs(l_intIndexLayerMarqueur).VerticalOffset = l_lngOffsetVerticalGroup + l_lngHauteurGroup * (l_intIndexLayerMarqueur - 5)
                                    l_laytCopyMarqueurs(l_intIndexLayerMarqueur).StartDataFieldIndex = 32
                                    l_laytCopyMarqueurs(l_intIndexLayerMarqueur).DurationDataFieldIndex = 34
                                End If
                                l_laytCopyMarqueurs(l_intIndexLayerMarqueur).Visible = True
                            End If
                        End If
                    End If
                End If
            End If
            l_ofilFiltreMarqueur.Decharger()
        Next
    End Sub

    Protected Sub Xgantt_Initialiser_Dates_Planning()

    End Sub

    ''' <summary>
    ''' Sets the time-scale bounds on the chart and in the form status. If either date is at or
    ''' before 31 Dec 1899, or at or after 31 Dec 2035, the call returns with nothing changed. Both
    ''' dates pass through HeureEte_ValideDate first, and the adjusted values are stored; the
    ''' parameters are ByVal, so the caller's variables keep their values.
    ''' </summary>
    Protected Sub Xgantt_Changer_Dates_Planning(ByVal p_DateDebut As Date, ByVal p_DateFin As Date)

        If p_DateDebut <= #12/31/1899# Or p_DateDebut >= #12/31/2035# Then
            Return
        End If
        If p_DateFin <= #12/31/1899# Or p_DateFin >= #12/31/2035# Then
            Return
        End If

        p_DateDebut = claAppChrono.HeureEte_ValideDate(p_DateDebut)
        p_DateFin = claAppChrono.HeureEte_ValideDate(p_DateFin)

        _oFormStatus.DateDebutPlanning = p_DateDebut
        _oFormStatus.DateFinPlanning = p_DateFin

        _obj_Gantt.TimeScaleStart = p_DateDebut
        _obj_Gantt.TimeScaleEnd = p_DateFin
        _obj_Gantt.TimeScaleStart = p_DateDebut

    End Sub

    'Retourne la date se trouvant au centre de la vue projection actuelle
    Protected Function Xgantt_Get_DateMilieuTaches(ByVal p_DateDebutVue As Date, ByVal p_DateFinVue As Date) As Date
        ' Returns the midpoint of the span covered by nodes lying strictly inside the given
        ' window. Marked nodes are tried first, and all nodes only when no marked node qualifies.
        ' If no node qualifies in either pass, the midpoint of the window itself is returned.
        Dim l_lngDureeVue As Long
        Dim l_DateMilieu As Date
        Dim l_NodeColSelected As VcNodeCollection
        Dim l_DateDebutTache As Date
        Dim l_DateFinTache As Date
        Dim l_DateDebutMin As Date
        Dim l_DateFinMax As Date
        Dim l_blnHaveNodeVue As Boolean

        Dim l_NodeConcerned As VcNode

        Dim l_blnHaveSelectedNode As Boolean

        Dim l_blnBoucleSelected As Boolean
        Dim l_blnBoucleUnselected As Boolean

        l_blnHaveNodeVue = False
        l_blnBoucleSelected = True
        l_blnBoucleUnselected = True
        l_NodeColSelected = _obj_Gantt.NodeCollection

        ' The loop runs at most twice. Pass 1 selects the marked nodes, and the check at the
        ' bottom stops the loop there if one fell inside the window. Otherwise pass 2 selects all
        ' nodes and scans them with the same rules.
        Do While l_blnBoucleSelected OrElse l_blnBoucleUnselected
            If l_blnBoucleSelected Then
                l_NodeColSelected.SelectNodes(VcSelectionType.vcMarked)
                l_blnBoucleSelected = False

            ElseIf l_blnBoucleUnselected Then
                l_NodeColSelected.SelectNodes(VcSelectionType.vcAll)
                l_blnBoucleUnselected = False

            End If
            l_blnHaveSelectedNode = l_NodeColSelected.Count > 0

            If l_blnHaveSelectedNode Then

                ' Data fields 1 and 5 are read as the node's start and end. Both comparisons are
                ' strict, so a node that starts or ends exactly on a window bound is ignored.
                For Each l_NodeConcerned In l_NodeColSelected
                    l_DateDebutTache = l_NodeConcerned.DataField(1)
                    l_DateFinTache = l_NodeConcerned.DataField(5)

                    If l_DateDebutTache > p_DateDebutVue AndAlso l_DateFinTache < p_DateFinVue Then
                        If Not l_blnHaveNodeVue Then
                            l_DateDebutMin = l_DateDebutTache
                            l_DateFinMax = l_DateFinTache
                            l_blnHaveNodeVue = True
                        Else

                            If l_DateDebutTache < l_DateDebutMin Then
                                l_DateDebutMin = l_DateDebutTache
                            End If
                            If l_DateFinTache > l_DateFinMax Then
                                l_DateFinMax = l_DateFinTache
                            End If
                        End If
                    End If

                Next
            End If

            If l_blnBoucleUnselected Then
                If l_blnHaveNodeVue Then
                    l_blnBoucleUnselected = False
                End If
            End If
        Loop

        ' Example: qualifying nodes 09:00–10:00 and 09:30–11:00 give bounds 09:00–11:00, a
        ' 120-minute span and a 10:00 midpoint. The halving is floating point, so a 121-minute
        ' span adds 60.5 minutes and lands on a half minute.
        If l_blnHaveNodeVue Then
            l_lngDureeVue = DateDiff(DateInterval.Minute, l_DateDebutMin, l_DateFinMax)
            l_DateMilieu = l_DateDebutMin.AddMinutes(l_lngDureeVue / 2)

        Else
            l_lngDureeVue = DateDiff(DateInterval.Minute, p_DateDebutVue, p_DateFinVue)
            l_DateMilieu = p_DateDebutVue.AddMinutes(l_lngDureeVue / 2)

        End If
        ' The midpoint goes through HeureEte_ValideDateByRef, which can adjust it in place before
        ' it is returned.
        claAppChrono.HeureEte_ValideDateByRef(l_DateMilieu)
        Xgantt_Get_DateMilieuTaches = l_DateMilieu

    End Function

    'récupère la plus grande projection affichée
    Protected Function Xgantt_Get_ZoneProjection_LevelCurr() As claZoneDonnee

        ' Group level 0 returns the grouping zone and level 1 the projection zone. Any other level
        ' reaches End Function without a Return, so the caller receives Nothing.
        Select Case _GroupLevelCurr
            Case 0
                Return _oFormStatus.AffichageActif.ZoneGroupement
            Case 1
                Return _oFormStatus.AffichageActif.ZoneProjection

        End Select

    End Function

#End Region

#Region "Interaction Utilisateur "

    'Centre la vue sur la tache passé en argument
    Protected Sub Xgantt_Centrer_sur_Tache(ByRef p_Node As VcNode)

        ' The node's own start and end serve as the window. The centre date is therefore the
        ' middle of the nodes lying strictly inside this task's span, or of the task itself if
        ' none do. If that date falls outside the current time scale, the scale is widened on that
        ' side only. The view then scrolls to the date and to the node, and the node is selected
        ' as if clicked.
        Dim l_datMilieu As Date
        l_datMilieu = Xgantt_Get_DateMilieuTaches(p_Node.DataField(1), p_Node.DataField(5))

        If _obj_Gantt.TimeScaleStart > l_datMilieu Then
            Xgantt_Changer_Dates_Planning(l_datMilieu, _obj_Gantt.TimeScaleEnd)
        End If

        If _obj_Gantt.TimeScaleEnd < l_datMilieu Then
            Xgantt_Changer_Dates_Planning(_obj_Gantt.TimeScaleStart, l_datMilieu)
        End If

        _obj_Gantt.ScrollToDate(l_datMilieu, VcHorizontalAlignment.vcLeftAligned, 1)
        _obj_Gantt.ScrollToNode(p_Node, VcVerticalAlignment.vcTopAligned)

        'Positionner sur la tache courante
        Xgantt_Clic_Tache(p_Node)

    End Sub

    'Selectionne la tache passée en paramètre
    Protected Sub Xgantt_Clic_Tache(ByRef p_NouveauNode As VcNode)
        ' The form is frozen only if it is not frozen already, and the flag records that this call
        ' did it. Only the call that froze the form unfreezes it, so an outer caller that froze
        ' first keeps control.
        Dim l_blnFige As Boolean

        l_blnFige = False

        'Mise en place du Flag de Figement (protection contre cycle soft->hard->soft->hard...)
        If Me._blnFormulaire_Geler = False Then
            Me.Formulaire_Geler_Application(True)
            l_blnFige = True
        End If

        ' All nodes are unmarked first so the new node is the only marked one. That sends
        ' Xgantt_Nouvelle_Selection_Nodes into its single-selection branch.
        Action_SelectionnerTout(False) 'Deselectionner toutes tous les nodes
        'Selectionner ce nouveau node 
        p_NouveauNode.Marked = True

        'Traitement du clic tache
        Xgantt_After_Clic_Tache(p_NouveauNode)

        'On refait deux fois exprès SI LA PREMIERE FOIS (on met pas refresh car sinon pb de scroll)
        'Raffraichir l'affichage des layers de liens affichés lorsque je clique sur les taches (car si je clic en retard sur une tache, il ne faut pas afficher les liens en cours, mais les liens de la tache cliquée)
        Xgantt_Nouvelle_Selection_Nodes()
        Xgantt_Nouvelle_Selection_Nodes() 'Déclenche comme si c'etait un clic d'utilisateur

        'Fin Traitement du clic tache
        If l_blnFige Then
            Me.Formulaire_Geler_Application(False) 'on enleve le flag de figement
        End If

    End Sub

    'Traitement du clic tache
    Protected Sub Xgantt_After_Clic_Tache(ByRef p_NouveauNode As VcNode)
        'Mettre à jour la Tache Courante

        Dim l_col_Groups As VcGroupCollection
        ' Declared without a value, so it starts False and stays False when no marked group is
        ' collapsed.
        Dim l_blnGroupContainCollapsed As Boolean
        Dim l_Group As VcGroup
        Dim l_NodeLast As VcNode

        ' The previous node is kept so that the limit dates are not reloaded when the same task is
        ' clicked again.
        l_NodeLast = _NodeCurr 'Sauvegarde de l'ancienne tache en cours avant changement du Node courant
        Xgantt_Changer_Node_Courant(p_NouveauNode)

        'Liens (marquage des ères de selection)
        _NodeColMarked = _obj_Gantt.NodeCollection
        _NodeColMarked.SelectNodes(VcSelectionType.vcMarked)

        ' For a specific planning, links are hidden and no date lines are refreshed here.
        ' Otherwise, links of the current node are shown only when no marked group is collapsed;
        ' if any marked group is collapsed, all links are hidden.
        If _oPlanning.Type_Planning <> eTypePlanning.Specifique Then

            l_col_Groups = _obj_Gantt.GroupCollection 'On récupère la collection de group actuelement affichée

            l_col_Groups.SelectGroups(VcGroupSelectionType.vcGroupSelectionMarked)

            For Each l_Group In l_col_Groups

                If l_Group.Collapsed = True Then
                    l_blnGroupContainCollapsed = True
                    Exit For
                End If
            Next

            If l_blnGroupContainCollapsed = False Then
                Liens_Afficher_Connexes_Tache(_NodeCurr) 'Afficher les liens en rapport avec le node passé en paramètre
            Else
                Liens_Masquer_Tout() 'ne pas afficher les liens connexes des tache car nous sommes en mode projetté.. 
            End If

            ' Compares data field 0 as strings and checks each step for Nothing, so the first
            ' click, with no previous node, always reloads.
            If Not l_NodeLast Is Nothing AndAlso Not l_NodeLast.AllData Is Nothing AndAlso Not l_NodeLast.DataField(0) Is Nothing AndAlso l_NodeLast.DataField(0).ToString = p_NouveauNode.DataField(0).ToString Then
                'INUTILE DE RAFFRAICHIR ON EST SUR LE MEME NODE
            Else
                ' A read-only task object loads the task from data field 0 only when that id is
                ' not blank. Decharger runs after every load attempt.
                Dim l_oTache As New claAppGestionTache(_oBag, _oPlanning)
                l_oTache.Lecture_Seule = True
                If (p_NouveauNode.DataField(0).ToString).Trim.Length > 0 Then
                    If l_oTache.Charger(p_NouveauNode.DataField(0), False) Then
                        'Affiches les dates limites en vu d'une projection individuelle
                        Xgantt_AfficherDatesLimites(l_oTache)
                    End If
                    l_oTache.Decharger()
                End If
            End If

        Else
            Liens_Masquer_Tout()
        End If

    End Sub

    'Soit On cliqué sur le graphe soit sur la grille, mise à jour du node tache courant + de toutes les autres variables courantes du programme ( rowTache, Group ...) -> Liens d'ordonnancement, layer alertes etc...
    Protected Sub Xgantt_Changer_Node_Courant(ByVal p_NouveauNode As VcNode)
        Dim l_intRowPosition As Integer

        ' The current node and the task row change together. The row is looked up in the
        ' planning's task table by data field 0 and passed to the planning's selection; an id
        ' absent from the table gives a Nothing row.
        _NodeCurr = p_NouveauNode
        If Not _NodeCurr Is Nothing Then
            Me._TacheCurr = Me._oPlanning.dsTache.TACHE.FindByID_TACHE(_NodeCurr.DataField(0)) 'Mettre a jour le row de tache courante
            _oPlanning.Selectionner_Tache(_TacheCurr)
            'Du même coup le code de l'event blnTacheEntreRowsSelected_Changed met à jour la tache courante
            l_intRowPosition = Me.Grille_Node_Get_Index(_NodeCurr)

        End If

    End Sub

    'Déclenche le processus de remarquage des Nodes prévu, nécessaire après une sélection par groupe, clic sur individuelle..., MAJ du _NodeCurr
    Protected Sub Xgantt_Nouvelle_Selection_Nodes()
        ' Rebuilds the current node from the marked nodes. _NodeCurr and _TacheCurr are cleared
        ' first, so afterwards they hold values only when exactly one node is marked. When several
        ' nodes are marked, both stay Nothing and _NodeOrder is left unchanged.
        Dim l_NodeLastTacheCurr As VcNode
        Dim l_SelectedCount As Integer

        _NodeColMarked = _obj_Gantt.NodeCollection
        _NodeColMarked.SelectNodes(VcSelectionType.vcMarked)

        l_NodeLastTacheCurr = _NodeCurr
        _NodeCurr = Nothing
        _TacheCurr = Nothing

        l_SelectedCount = _NodeColMarked.Count

        ' With no node marked, the current node, task, planning selection and order list are
        ' reset, the no-selection event is raised, and links and date lines are hidden.
        If l_SelectedCount = 0 Then

            _NodeCurr = Nothing
            _TacheCurr = Nothing
            _oPlanning.Selectionner_Tache(Nothing)
            _NodeOrder.Clear()

            RaiseEvent Selection_Aucune_Tache(EventArgs.Empty)

            'Traitement du clic tache
            Liens_Masquer_Tout()

            ' The CType selects the claAppGestionTache overload, which hides all date lines when
            ' given Nothing; a bare Nothing would fit both overloads.
            Xgantt_AfficherDatesLimites(CType(Nothing, claAppGestionTache))
            'Fin Traitement du clic tache
        ElseIf l_SelectedCount = 1 Then
            ' With one node marked, the code below reads _NodeCurr and _TacheCurr, which were
            ' cleared above, so their values come from this call. _NodeOrder is then reset to hold
            ' only this node's ID.
            Me.f_Selection_Premiere_Tache_Node(False)

            'Traitement du clic tache
            'Liens (marquage des ères de selection) -> Modif pour appels séparés
            If Not _NodeCurr Is Nothing Then
                Liens_Afficher_Connexes_Tache(_NodeCurr)
            End If

            _NodeOrder.Clear()
            _NodeOrder.Add(_NodeCurr.ID)

            ' _TacheCurr is a row here, so the row overload reloads the task by its ID before
            ' drawing the lines.
            Xgantt_AfficherDatesLimites(_TacheCurr)

            RaiseEvent Selection_Tache_Unique(EventArgs.Empty)

        Else

            ' With several nodes marked, only the multiple-selection event is raised.
            RaiseEvent Selection_Tache_Multiples(EventArgs.Empty)
        End If

    End Sub

    ''' <summary>
    ''' Applies the stored condensed-time-scale flag to section 0 of every time scale. It walks the
    ''' collection with FirstTimeScale and NextTimeScale until Nothing is returned.
    ''' </summary>
    Private Sub Xgantt_Initialiser_EchelleTemps()

        Dim l_TimeScaleColl As VcTimeScaleCollection
        Dim l_TimeScale As VcTimeScale

        l_TimeScaleColl = _obj_Gantt.TimeScaleCollection
        l_TimeScale = l_TimeScaleColl.FirstTimeScale
        Do Until l_TimeScale Is Nothing
            l_TimeScale.Section(0).NonWorkIntervalsCollapsed = _oFormStatus.AffichageActif.Enregistrement.FLAG_ECHELLE_TEMPS_CONDENSEE
            l_TimeScale = l_TimeScaleColl.NextTimeScale
        Loop

    End Sub

    ''' <summary>
    ''' Same walk as Xgantt_Initialiser_EchelleTemps, but it uses the caller's value instead of the
    ''' display record's flag.
    ''' </summary>
    Private Sub Xgantt_Update_EchelleTemps(ByVal p_blnCondenser As Boolean)
        Dim l_TimeScaleColl As VcTimeScaleCollection
        Dim l_TimeScale As VcTimeScale

        l_TimeScaleColl = _obj_Gantt.TimeScaleCollection
        l_TimeScale = l_TimeScaleColl.FirstTimeScale
        Do Until l_TimeScale Is Nothing
            l_TimeScale.Section(0).NonWorkIntervalsCollapsed = p_blnCondenser
            l_TimeScale = l_TimeScaleColl.NextTimeScale
        Loop

    End Sub

    ''' <summary>
    ''' Loads the row's task read-only by ID and draws its date lines. If loading fails, the lines
    ''' keep their previous state.
    ''' </summary>
    Private Sub Xgantt_AfficherDatesLimites(ByRef p_rowTache As dsTache1.TACHERow)
        Dim l_oTache As claAppGestionTache
        l_oTache = New claAppGestionTache(_oBag, _oPlanning)
        l_oTache.Lecture_Seule = True
        If l_oTache.Charger(p_rowTache.ID_TACHE, False) Then
            Xgantt_AfficherDatesLimites(l_oTache)
        End If
        l_oTache.Decharger()
    End Sub

    ''' <summary>
    ''' Shows up to four constraint date lines; a date at or before 31 Dec 1899 counts as absent and
    ''' hides its line. When there is no loaded task, or the planning is specific, all four lines
    ''' are hidden.
    ''' </summary>
    Private Sub Xgantt_AfficherDatesLimites(ByRef p_oTache As claAppGestionTache)
        Dim l_lineDateLimiteDebutTotGamme As Boolean
        Dim l_lineDateLimiteFinTardGamme As Boolean
        Dim l_oLigneDeCommande As VcDateLine
        Dim l_dateObj As Date

        l_lineDateLimiteDebutTotGamme = False
        l_lineDateLimiteFinTardGamme = False

        If p_oTache Is Nothing OrElse Not p_oTache.EstCharger OrElse _oPlanning.Type_Planning = eTypePlanning.Specifique Then
            'aucunes contraintes à afficher
            l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneDebutAuPlusTotGamme")
            l_oLigneDeCommande.Visible = False
            l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneFinAuPlusTardGamme")
            l_oLigneDeCommande.Visible = False

            l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneDebutAuPlusTot")
            l_oLigneDeCommande.Visible = False
            l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneFinAuPlusTard")
            l_oLigneDeCommande.Visible = False
            Exit Sub
        End If

        ' The routing ("Gamme") lines are handled first because the display of the task-level
        ' lines depends on whether they were shown.
        l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneDebutAuPlusTotGamme")
        l_dateObj = p_oTache.GetDateContrainte(eTypeContrainte.DateDebutPlusTotGamme, -1)
        If l_dateObj > #12/31/1899# Then
            l_oLigneDeCommande.Date = l_dateObj
            l_oLigneDeCommande.Visible = True
            l_lineDateLimiteDebutTotGamme = True
        Else
            l_oLigneDeCommande.Visible = False
        End If

        l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneFinAuPlusTardGamme")
        l_dateObj = p_oTache.GetDateContrainte(eTypeContrainte.DateFinPlusTardGamme, -1)
        If l_dateObj > #12/31/1899# Then
            l_oLigneDeCommande.Date = l_dateObj
            l_oLigneDeCommande.Visible = True
            l_lineDateLimiteFinTardGamme = True
        Else
            l_oLigneDeCommande.Visible = False
        End If

        l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneDebutAuPlusTot")
        l_dateObj = p_oTache.GetDateContrainte(eTypeContrainte.DateDebutPlusTot, -1)
        If l_dateObj > #12/31/1899# Then
            ' The task-level line is hidden when the routing line is visible and the task date
            ' equals the task's routing date. For example, an earliest start of 08:00 against a
            ' routing date of 08:00 shows one line; 10:00 against 08:00 shows both.
            If Not l_lineDateLimiteDebutTotGamme OrElse l_dateObj <> p_oTache.Date_Debut_Plus_Tot_Gamme Then
                l_oLigneDeCommande.Date = l_dateObj
                l_oLigneDeCommande.Visible = True
            Else
                l_oLigneDeCommande.Visible = False
            End If
        Else
            l_oLigneDeCommande.Visible = False
        End If

        l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneFinAuPlusTard")
        l_dateObj = p_oTache.GetDateContrainte(eTypeContrainte.DateFinPlusTard, -1)
        If l_dateObj > #12/31/1899# Then
            ' Same rule for the latest end, compared against the task's routing latest end.
            If Not l_lineDateLimiteFinTardGamme OrElse l_dateObj <> p_oTache.Date_Fin_Plus_Tard_Gamme Then
                l_oLigneDeCommande.Date = l_dateObj
                l_oLigneDeCommande.Visible = True
            Else
                l_oLigneDeCommande.Visible = False
            End If
        Else
            l_oLigneDeCommande.Visible = False
        End If
    End Sub


#End Region
#End Region

#Region "Function Sub Utiles"

    ''' <summary>
    ''' Sets the caption of each named date line, including the two scheduling-limit lines, using
    ''' _oBag.Local.GetText with the resource id, a text key and a French text. Lines are found by
    ''' name, so these names must match those used by Xgantt_AfficherDatesLimites.
    ''' </summary>
    Protected Sub f_Localiser_Date_Lines_Xgantt()
        ' LOCALISATION DES LIGNES VERTICALES DEFINIS
        Dim l_oLigneDeCommande As VcDateLine

        l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("DateLine")
        l_oLigneDeCommande.Text = CStr(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                        "_#2898", _
                                        "Date et heure courante").Clone)
        l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneDebutAuPlusTotGamme")
        l_oLigneDeCommande.Text = CStr(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                        "_#2894", _
                                        "Date de début au plus tôt de la gamme").Clone)
        l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneFinAuPlusTardGamme")
        l_oLigneDeCommande.Text = CStr(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                        "_#2895", _
                                        "Date de fin au plus tard de la gamme").Clone)
        l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneDebutAuPlusTot")
        l_oLigneDeCommande.Text = CStr(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                        "_#2896", _
                                        "Date de début au plus tôt de la tâche").Clone)
        l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneFinAuPlusTard")
        l_oLigneDeCommande.Text = CStr(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                        "_#2897", _
                                        "Date de fin au plus tard de la tâche").Clone)

        l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneLimiteOrdo")
        l_oLigneDeCommande.Text = CStr(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                        "_#2924", _
                                        "Date de début de l'ordonnancement").Clone)

        l_oLigneDeCommande = Me._obj_Gantt.DateLineCollection.DateLineByName("LigneLimiteFinOrdo")
        l_oLigneDeCommande.Text = CStr(Me._oBag.Local.GetText(My.Resources.Resources.ID_RES, _
                                        "_#2925", _
                                        "Date de fin de l'ordonnancement").Clone)

    End Sub

#End Region

End Class
