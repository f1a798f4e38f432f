' Links on the Gantt chart can be edited or deleted here, and the chart's color and pattern maps,
' task nodes and links are loaded from the planning datasets. Both link actions follow the same
' order: open a history group, snapshot the link record, apply the change, propagate constraints
' on both end tasks, record a claModifLien, run the planning automaton, then validate the group,
' or cancel it when the record could not be loaded. Loading adds a node for each task that passes
' the display filter and is visible, then adds each link whose two end tasks are visible, so nodes
' must exist before their links. Node data carries the task id in field 0, which the link actions
' read back through DataField(0).
Imports CalreVo.Kernel
Imports NETRONIC.XGantt


Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Imports DirectPlanning.AppLayer.Consts
Imports DirectPlanning.AppLayer
Imports DirectPlanning.AppData
Imports DirectPlanning.DataLayer

Partial Public Class frmGantt
    Inherits DirectPlanning.WinLayer.frmMDIRoot


#Region " --------------------------------------------- Membres de la classe "







    ''' <summary>
    ''' Edits the link between the two tasks whose ids are read from DataField(0) of the link's
    ''' predecessor and successor nodes. Once the dialog is configured, the history group is
    ''' validated and the link is put back in _tabLinkVisibles whether the user confirms or cancels.
    ''' Only the OK path changes planning data.
    ''' </summary>
    Public Sub Action_Liens_Detail(ByVal p_Link As VcLink)

        Dim frm As frmDetailLien2
        Dim cEtat As eModeSaisie
        Dim Histo As claAppHistorique

        frm = New frmDetailLien2(Me._oBag, Me._oPlanning, Nothing)

        ' The dialog keeps the read-only search mode when the planning is in it, and otherwise
        ' opens for modification.
        If Me._oPlanning.ModeSaisie = eModeSaisie.OUVERTURE_RECHERCHE Then
            cEtat = eModeSaisie.OUVERTURE_RECHERCHE
        Else
            cEtat = eModeSaisie.MODIFICATION
        End If

        With Me._oPlanning.Historique
            ' The group is opened before anything is recorded, so every path below must close it,
            ' with Valider_Groupe after configuration or Annuler_Groupe when configuration fails.
            .Ajouter_Groupe(Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2214", "Modification d'un lien"), eTypeGroupeHistorique.STANDARD, eTypeActionGroupeHistorique.DETAIL, Me.GetDateGauche, Me.GetListeTacheSelectionnee)
        End With

        Histo = New claAppHistorique
        ' When configuration returns False, no dialog is shown and the open history group is
        ' cancelled in the Else branch.
        If frm.Formulaire_Configurer(cEtat, _
                                    p_Link.PredecessorNode.DataField(0), _
                                    p_Link.SuccessorNode.DataField(0), _
                                    eTypeModif.SILENCIEUSE) = True Then

            With frm
                ' The snapshot is taken from the dialog's ClasseGestion record before ShowDialog,
                ' so the history element holds the link as it was before the edit.
                Histo.Initialiser(eTypeActionModification.MODIF_ELEMENT, eTypeElementModification.LIEN, .ClasseGestion.Enregistrement)
                If frm.ShowDialog(Me) = DialogResult.OK Then

                    ' Both end tasks are propagated because the edited link ties them together,
                    ' and either one's constraints may depend on it.
                    Me._oPlanning.IndusTache_PropagerContraintes(p_Link.PredecessorNode.DataField(0))
                    Me._oPlanning.IndusTache_PropagerContraintes(p_Link.SuccessorNode.DataField(0))

                    ' The change is keyed by the predecessor and successor task ids, matching the
                    ' key used by the deletion path.
                    Me._oPlanning.ColModifLiens.Add(New claModifLien(p_Link.PredecessorNode.DataField(0), _
                                                                     p_Link.SuccessorNode.DataField(0), _
                                                                     1, _
                                                                     eTypeActionModification.MODIF_ELEMENT))

                    ' The history element joins the group only on OK, so a cancelled dialog
                    ' validates a group without this element.
                    Me._oPlanning.Historique.Ajouter_Element(Histo)

                    Try
                        ' Unlike the deletion path, no starting task row is passed to the
                        ' automaton here.
                        Me._oPlanning.IndusTache_AutomatePlanification(Nothing, Nothing, _
                                                                       ClaAppPlanning.ePlanif_MajAlertes.Planif_Avec_AlerteS, _
                                                                       ClaAppPlanning.ePlanif_Historisation.Planif_Avec_Historisation, _
                                                                       ClaAppPlanning.ePlanif_ActivationManuelle.Planif_Sans_ActivationManuelle, _
                                                                       ClaAppPlanning.ePlanif_VerifVerrouillees.Planif_Avec_VerifVerrouillees)

                    Catch ex As ClaException

                        ' A ClaException from planning does not undo the saved edit; the message
                        ' is shown, planning aid and calage are switched off, the menu is
                        ' refreshed, and execution continues to the refresh calls below.
                        MessageBox.Show(ex.Message, _
                                        Me._oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), _
                                        MessageBoxButtons.OK, MessageBoxIcon.Error)

                        Me._oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                        Me._frmMain.Configuration_Menu_Planification()

                    End Try

                    ' These refreshes run on OK even when the automaton failed.
                    Me._frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()
                    Me._frmMain.Planning_rendreInvalideOrdonnancement()

                End If




                With Me._oPlanning.Historique
                    .Valider_Groupe(Me.GetDateGauche, Me.GetListeTacheSelectionnee)
                End With

                Me._frmMain.Configuration_Menu_Rapide()

                ' The link is added to the visible list on both dialog outcomes.
                Me._tabLinkVisibles.Add(p_Link)
            End With

        Else

            Me._oPlanning.Historique.Annuler_Groupe()

        End If

    End Sub

    ''' <summary>
    ''' Deletes _LinkCurr. Nothing happens in search mode or when no link is current. All links are
    ''' hidden first; at the end, the links of the current node are shown again whether or not the
    ''' deletion succeeded.
    ''' </summary>
    Public Sub Action_Liens_Supprimer()

        Dim cGestion As claAppGestionLien

        Dim Histo As claAppHistorique

        Dim PredecessorNode As VcNode
        Dim SuccessorNode As VcNode

        cGestion = New claAppGestionLien(Me._oBag, Me._oPlanning)

        If Me._oPlanning.ModeSaisie = eModeSaisie.OUVERTURE_RECHERCHE Then
            Exit Sub
        End If
        If Me._LinkCurr Is Nothing Then
            Exit Sub
        End If

        Me.Liens_Masquer_Tout()

        ' The end nodes are kept in locals because _LinkCurr is cleared after a successful save,
        ' while propagation and the automaton still need them.
        PredecessorNode = Me._LinkCurr.PredecessorNode
        SuccessorNode = Me._LinkCurr.SuccessorNode

        With Me._oPlanning.Historique
            .Ajouter_Groupe(Me._oBag.Local.GetText(My.Resources.ID_RES, "_#2215", "Suppression d'un lien"), eTypeGroupeHistorique.STANDARD, eTypeActionGroupeHistorique.LIEN_SUPPRIMER, Me.GetDateGauche(), Me.GetListeTacheSelectionnee)
        End With

        Histo = New claAppHistorique
        ' If the link record cannot be loaded by source id, destination id and 1, the history
        ' group is cancelled and nothing is deleted.
        If cGestion.Charger(PredecessorNode.DataField(0), SuccessorNode.DataField(0), 1) Then
            With Histo
                ' The snapshot is taken before Supprimer, so the history keeps the record as it
                ' was before deletion and the deletion can be replayed or reversed from it.
                .Initialiser(eTypeActionModification.DELETE_ELEMENT, eTypeElementModification.LIEN, cGestion.Enregistrement)
            End With
            ' The order is delete, then Valider(-1), then Enregistrer. History, the visible list
            ' and the planning are updated only when the save returns True.
            cGestion.Supprimer()
            cGestion.Valider(-1)

            If cGestion.Enregistrer() Then
                Me._oPlanning.Historique.Ajouter_Element(Histo)

                Me._tabLinkVisibles.Remove(Me._LinkCurr)

                ' _LinkCurr is still set here, so its nodes give the same ids as the locals.
                Me._oPlanning.ColModifLiens.Add(New claModifLien(Me._LinkCurr.PredecessorNode.DataField(0), _
                                                                Me._LinkCurr.SuccessorNode.DataField(0), _
                                                                1, _
                                                                eTypeActionModification.DELETE_ELEMENT))


                Me._oPlanning.IndusTache_PropagerContraintes(PredecessorNode.DataField(0))
                Me._oPlanning.IndusTache_PropagerContraintes(SuccessorNode.DataField(0))

                ' The successor task's row is passed to the automaton as its starting task.
                Dim row As dsTache1.TACHERow = Me._oPlanning.dsTache.TACHE.FindByID_TACHE(SuccessorNode.DataField(0))

                Try
                    Me._oPlanning.IndusTache_AutomatePlanification(row, Nothing, _
                                                                   ClaAppPlanning.ePlanif_MajAlertes.Planif_Avec_AlerteS, _
                                                                   ClaAppPlanning.ePlanif_Historisation.Planif_Avec_Historisation, _
                                                                   ClaAppPlanning.ePlanif_ActivationManuelle.Planif_Sans_ActivationManuelle, _
                                                                   ClaAppPlanning.ePlanif_VerifVerrouillees.Planif_Avec_VerifVerrouillees)

                Catch ex As ClaException

                    ' The deletion is already saved when this error is shown; only the planning
                    ' aid and calage are switched off.
                    MessageBox.Show(ex.Message, _
                                    Me._oLocal.GetText(My.Resources.ID_RES, "_#0184", "Erreur"), _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)

                    Me._oPlanning.IndusTache_Desactiver_AidePlanif_et_Calage()
                    Me._frmMain.Configuration_Menu_Planification()

                End Try

                ' _LinkCurr is cleared only after a successful save, so a failed save leaves the
                ' same link current.
                Me._LinkCurr = Nothing
            End If

            ' This refresh, the repositioning and the group validation run once the record loaded,
            ' even when the save returned False.
            Me._frmMain.MDI_Mettre_A_Jour_Taches_Modifiees()

            ' The display is repositioned only when some nodes are marked.
            If Me._NodeColMarked.Count > 0 Then
                Me.Repositionne_Affichage()
            End If

            With Me._oPlanning.Historique
                .Valider_Groupe(Me.GetDateGauche, Me.GetListeTacheSelectionnee)
            End With

            Me._frmMain.Configuration_Menu_Rapide()
        Else

            Me._oPlanning.Historique.Annuler_Groupe()


        End If

        ' This is the counterpart of Liens_Masquer_Tout above and runs on every path that gets
        ' past the early exits.
        If Me.Node_Valide(Me._NodeCurr) Then
            Me.Liens_Afficher_Connexes_Tache(Me._NodeCurr)
        End If

    End Sub


    ' -------------------------------------------------------------------------- Couleurs

    Private Sub Chargement_Charger_Maps_Couleurs()

        ' Map set 0 is selected before the color map is looked up by name.
        Me._obj_Gantt.MapCollection.SelectMaps(0)

        Dim mp As VcMap

        mp = Me._obj_Gantt.MapCollection.MapByName(MAP_COULEUR)

        Dim p As New claPaletteDP
        Dim en As VcMapEntry

        ' Each palette color gets one entry keyed by its ARGB integer as a string. Node color
        ' strings built from ARGB.ToString, as in Chargement_Construire_Lignes_Node, must match
        ' these keys to be colored.
        For Each c As claCouleur In p.Couleurs.Values

            en = mp.CreateEntry
            en.DataFieldValue = c.ARGB.ToString
            en.LegendText = ""
            en.Color = c.Color
        Next


        ' Three fixed entries follow the palette, and only the INACTIF entry has legend text.
        en = mp.CreateEntry
        en.DataFieldValue = INACTIF.ToString
        en.LegendText = "INACTIF"
        en.Color = Color.FromArgb(INACTIF)

        en = mp.CreateEntry
        en.DataFieldValue = eCouleurs.aucune.ToString
        en.LegendText = ""
        en.Color = Color.FromArgb(eCouleurs.aucune)

        en = mp.CreateEntry
        en.DataFieldValue = eCouleurs.Default_Tache.ToString
        en.LegendText = ""
        en.Color = Color.FromArgb(eCouleurs.Default_Tache)


    End Sub


    ' ------------------------------------------------------- Motifs / marqueurs

    Private Sub Chargement_Charger_Maps_Motifs_Marqueurs()

        Dim mp As VcMap
        ' Map set 0 is selected before the pattern map is looked up by name, as for the color map.
        Me._obj_Gantt.MapCollection.SelectMaps(0)

        mp = Me._obj_Gantt.MapCollection.MapByName(MAP_PATTERN_MARQUEUR)

        ' The table maps integer codes to fill patterns, and each pair becomes one map entry keyed
        ' by the code as a string. Hashtable.Add throws on a duplicate key, so each code may
        ' appear only once.
        Dim hs As New Hashtable

        hs.Add(-1, VcFillPattern.fpSolid_18)

        hs.Add(6, VcFillPattern.gosUserPattern000)
        hs.Add(7, VcFillPattern.gosUserPattern001)
        hs.Add(8, VcFillPattern.gosUserPattern002)
        hs.Add(9, VcFillPattern.gosUserPattern003)
        hs.Add(10, VcFillPattern.gosUserPattern004)
        hs.Add(11, VcFillPattern.gosUserPattern005)
        hs.Add(34, VcFillPattern.gosUserPattern028)
        hs.Add(35, VcFillPattern.gosUserPattern029)
        hs.Add(32, VcFillPattern.gosUserPattern026)
        hs.Add(33, VcFillPattern.gosUserPattern027)
        hs.Add(31, VcFillPattern.gosUserPattern025)
        hs.Add(30, VcFillPattern.gosUserPattern024)

        hs.Add(0, VcFillPattern.PatternFill_VerticalLine)
        hs.Add(25, VcFillPattern.gosUserPattern019)
        hs.Add(29, VcFillPattern.gosUserPattern023)

        hs.Add(1, VcFillPattern.PatternFill_HorizontalLine)
        hs.Add(24, VcFillPattern.gosUserPattern018)
        hs.Add(28, VcFillPattern.gosUserPattern022)

        hs.Add(19, VcFillPattern.gosUserPattern013)

        ' Some codes are given patterns by casting a raw integer to VcFillPattern instead of
        ' naming an enum member.
        hs.Add(3, CType(5, VcFillPattern))
        hs.Add(23, VcFillPattern.gosUserPattern017)
        hs.Add(18, VcFillPattern.gosUserPattern012)

        hs.Add(2, VcFillPattern.PatternFill_ForwardDiagonalLine)
        hs.Add(22, VcFillPattern.gosUserPattern016)

        hs.Add(43, VcFillPattern.gosUserPattern037)

        hs.Add(4, CType(6, VcFillPattern))
        hs.Add(48, VcFillPattern.gosUserPattern042)
        hs.Add(49, VcFillPattern.gosUserPattern043)
        hs.Add(50, VcFillPattern.gosUserPattern044)
        hs.Add(41, VcFillPattern.gosUserPattern035)
        hs.Add(44, VcFillPattern.gosUserPattern038)
        hs.Add(51, VcFillPattern.gosUserPattern045)

        hs.Add(5, CType(7, VcFillPattern))
        hs.Add(52, VcFillPattern.gosUserPattern046)
        hs.Add(42, VcFillPattern.gosUserPattern036)
        hs.Add(47, VcFillPattern.gosUserPattern041)
        hs.Add(39, VcFillPattern.gosUserPattern033)
        hs.Add(38, VcFillPattern.gosUserPattern032)
        hs.Add(45, VcFillPattern.gosUserPattern039)
        hs.Add(40, VcFillPattern.gosUserPattern034)
        hs.Add(37, VcFillPattern.gosUserPattern031)
        hs.Add(36, VcFillPattern.gosUserPattern030)


        '---------------------------------------------------------------------------------
        Dim mpe As VcMapEntry

        Dim de As DictionaryEntry


        ' Hashtable enumeration order is not insertion order, so map entries are created in an
        ' unspecified order; only the key-to-pattern pairs matter.
        For Each de In hs

            mpe = mp.CreateEntry
            mpe.DataFieldValue = de.Key.ToString
            mpe.LegendText = ""
            mpe.Pattern = CType(de.Value, VcFillPattern)

        Next

    End Sub


    ' ---------------------------------------------------------------------- Taches et liens


    Private Function Chargement_Construire_Lignes_Node(ByRef p_rowTache As dsTache1.TACHERow) As String(,)

        Dim Libelle_Tache As String
        Dim Couleur_Tache As String

        ' The array is 5 rows by 2 columns, indices 0 to 4. Column 0 holds a line's label and
        ' column 1 its color string, so NB_LIGNE_PAR_TACHE must not exceed 5, or the first loop
        ' writes past the array.
        Dim p_Lignes_Node(4, 1) As String

        Dim Ligne As Integer

        ' Within a line, zone 1 is read only when zone 0 is configured, and zone 2 only when zone
        ' 1 is.
        For Ligne = 0 To Me._oFormStatus.AffichageActif.Enregistrement.NB_LIGNE_PAR_TACHE - 1
            'Pour chaque ligne

            If Me._tab_Zone_Layer(Ligne, 0).Length > 0 Then
                '------------------------------------------------------ Libellés

                ' - Ajout de la zone 0 seule.
                Libelle_Tache = Me._oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me._tab_Zone_Layer(Ligne, 0))

                ' The " - " separator is added only when text already exists. For example, an
                ' empty zone 0 value with zone 1 "A" gives "A", while zone 0 "X" with zone 1 "A"
                ' gives "X - A".
                If Me._tab_Zone_Layer(Ligne, 1).Length > 0 Then
                    ' - Ajout de la zone 1.
                    Libelle_Tache = Libelle_Tache & IIf(Libelle_Tache.Length > 0, " - ", "") & _
                                    Me._oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me._tab_Zone_Layer(Ligne, 1))

                    If Me._tab_Zone_Layer(Ligne, 2).Length > 0 Then
                        ' - Ajout de la zone 2.
                        Libelle_Tache = Libelle_Tache & IIf(Libelle_Tache.Length > 0, " - ", "") & _
                                        Me._oAppDonnee.GetDonnee_ByCleDonnee(p_rowTache, Me._tab_Zone_Layer(Ligne, 2))
                    End If

                End If

            Else
                '------------------------------------------------------ Pas de libellé
                Libelle_Tache = ""
            End If

            ' Color is applied only when the line imposes it and the task is below 100 percent
            ' progress. For example, a task at 100 gets the null color even on an imposed line.
            If Me._tab_Impose_Couleur(Ligne) AndAlso p_rowTache.DEGRE_AVANCEMENT < 100 Then
                '------------------------------------------------------ Couleur
                If Me._tab_Couleur_Layer(Ligne).Length > 0 Then
                    ' A configured color key takes precedence. Otherwise the palette default is
                    ' used, written as its ARGB string to match the color map keys.
                    Couleur_Tache = Me._oAppDonnee.GetCouleur_ByCleDonnee(p_rowTache, Me._tab_Couleur_Layer(Ligne))
                Else
                    Couleur_Tache = Me._p.CouleurDefaut.ARGB.ToString
                End If
            Else
                ' The integer literal is converted implicitly to the string "-99999999".
                Couleur_Tache = -99999999  ' = null color  = Color.Empty.ToArgb
            End If

            p_Lignes_Node(Ligne, 0) = Libelle_Tache
            p_Lignes_Node(Ligne, 1) = Couleur_Tache

        Next

        ' Rows from the active line count up to 4 are filled with an empty label and the null
        ' color, so the array always has 5 defined rows. When the count is 0, every row is filled
        ' here.
        For Ligne = Me._oFormStatus.AffichageActif.Enregistrement.NB_LIGNE_PAR_TACHE To 4
            'Plus de tableau de lignes
            p_Lignes_Node(Ligne, 0) = ""
            p_Lignes_Node(Ligne, 1) = -99999999  ' = null color  = Color.Empty.ToArgb
        Next

        Chargement_Construire_Lignes_Node = p_Lignes_Node


    End Function

    ''' <summary>
    ''' Loads every visible task as a node, then every link whose two end tasks are visible,
    ''' reporting progress along the way. Caches are reset before and after so values from an
    ''' earlier load are not reused.
    ''' </summary>
    Private Sub Chargement_Charger_Taches_et_Liens()



        ' The last reported value starts at 4, so the first computed value, at least 75, is always
        ' reported.
        Dim LastPrgb As Int16 = 4
        Dim PrgBarre As Int16

        Dim iCount As Int32 = 0
        ' The total counts all TACHE rows, while the loop runs only over rows that pass the
        ' display filter.
        Dim iTotal As Int32 = Me._oPlanning.dsTache.TACHE.Rows.Count

        Dim Min As Int32
        Dim Max As Int32

        Min = 75
        Max = 90



        Dim lastRowModeAffRessource As dsModeAffichageRessource0.MODE_AFFICHAGE_RESSOURCERow()
        Dim rowLien As dsLien0.LIENRow
        Dim rowTachePre As dsTache1.TACHERow
        Dim rowTacheSuc As dsTache1.TACHERow
        Dim rowModeAffRessources As dsModeAffichageRessource0.MODE_AFFICHAGE_RESSOURCERow()
        Dim rowLiens As dsLien0.LIENRow()
        Dim RowTaches As dsTache1.TACHERow()

        '---------------------------------------------------------------------- Taches

        Dim cLib As String


        cLib = Me._oLocal.GetText(My.Resources.ID_RES, "_#2750", "Chargement des tâches")
        Me._oBag.Progression.ModifierProgression1(80, cLib)

        ' - Chargement des lignes par tache.
        rowModeAffRessources = Me._oFormStatus.AffichageActif.GetSectionsVisible()

        ' - Chargement des ressources visibles.
        lastRowModeAffRessource = Me._oFormStatus.AffichageActif.GetRessourcesVisible()

        '---------------------- RAZ Cache
        Me._donneeTri = Nothing
        ' Sort, group and projection caches are cleared with the data lists and colors before
        ' nodes are built.
        Me._donneeProTri = Nothing
        Me._donneeGrp = Nothing
        Me._donneePro = Nothing

        Me._oAppDonnee.ResetListes()

        Me.f_ResetCouleur()


        '-------------------------------------------- Chargement des tâches

        RowTaches = CType(Me._oPlanning.dsTache.TACHE.Select(filterExpression:=Me.f_Filtrage_Mode_Affichage(), _
                                                             sort:="", _
                                                             recordStates:=DataViewRowState.CurrentRows), 
                          dsTache1.TACHERow())


        ' RowTaches holds only current rows that match the display-mode filter, in table order.
        Dim rowTache As dsTache1.TACHERow
        Dim iNbTache = RowTaches.Count

        Dim iCpt As Int32 = 0


        For iCpt = 0 To iNbTache - 1


            rowTache = RowTaches(iCpt)


            iCount = iCount + 1

            ' progressbar !
            Dim fRawPrgBar As Double = iCount / iTotal
            ' The task share maps onto 75 to 90. For example, with 200 rows and iCount 100,
            ' fRawPrgBar is 0.5 and PrgBarre is 75 plus Int(7.5), giving 82.
            PrgBarre = CShort(Min + Int((Max - Min) * fRawPrgBar))
            If PrgBarre > LastPrgb Then
                Me._oBag.Progression.ModifierProgression1(PrgBarre, cLib)
                ' Setting LastPrgb one above the reported value means the next report needs at
                ' least a two-point rise. After reporting 82, LastPrgb is 83, so the next report
                ' is 84.
                LastPrgb = PrgBarre + 1
            End If

            ' Visibility also depends on the visible sections and resources loaded above.
            If Me._oFormStatus.Tache_Est_Visible(rowTache, rowModeAffRessources, lastRowModeAffRessource) Then
                'S'il y a encore des projections à afficher.

                Me.Chargement_Ajouter_1_Node(rowTache)
            End If
        Next

        '-------------------------------------------- Chargement des liens
        Me._oBag.Progression.ModifierProgression1(95, _
                                                  Me._oLocal.GetText(My.Resources.ID_RES, "_#2216", "Chargement des liens"))


        ' All current link rows are taken, and each is filtered by the visibility of its end
        ' tasks.
        rowLiens = CType(Me._oPlanning.dsLien.LIEN.Select(filterExpression:="", _
                                                          sort:="", _
                                                          recordStates:=DataViewRowState.CurrentRows), 
                         dsLien0.LIENRow())

        For Each rowLien In rowLiens

            rowTachePre = Me._oPlanning.dsTache.TACHE.FindByID_TACHE(rowLien.ID_TACHE_SOURCE)

            rowTacheSuc = Me._oPlanning.dsTache.TACHE.FindByID_TACHE(rowLien.ID_TACHE_DESTINATION)

            ' A link is inserted only when both of its end tasks passed the same visibility test
            ' used for nodes, so both nodes exist in the chart.
            If Me._oFormStatus.Tache_Est_Visible(rowTachePre, rowModeAffRessources, lastRowModeAffRessource) AndAlso _
               Me._oFormStatus.Tache_Est_Visible(rowTacheSuc, rowModeAffRessources, lastRowModeAffRessource) Then

                Me.Chargement_Ajouter_1_Lien(rowLien)

            End If

        Next

        '----------------------------------------- libération

        RowTaches = Nothing
        rowModeAffRessources = Nothing
        lastRowModeAffRessource = Nothing
        rowLiens = Nothing

        'RAZ Cache
        Me._oAppDonnee.ResetListes()

        Me.f_ResetCouleur()


    End Sub

    ''' <summary>
    ''' Builds the 56-slot record (indices 0 to 55) for one task, with the task id in slots 0 and
    ''' 55, and inserts it as a node. Slot 0 is what DataField(0) returns to the link actions and
    ''' node removal.
    ''' </summary>
    Protected Function Chargement_Ajouter_1_Node(ByRef p_rowTache As dsTache1.TACHERow) As VcNode
        'Ajout 1 node

        Dim oVcNode As VcNode

        Dim Donnees(55) As Object

        Donnees(0) = p_rowTache.ID_TACHE
        Donnees(55) = p_rowTache.ID_TACHE

        'Dates
        Me.Node_SetDates(Donnees, p_rowTache)
        'Projection 
        Me.Node_SetProjection(Donnees, p_rowTache)
        'Affichage
        Me.Node_SetAffichage(Donnees, p_rowTache)
        'Etat tache
        Me.Node_SetEtatTache(Donnees, p_rowTache)

        'Alertes
        Me.Node_SetAlerte(Donnees, p_rowTache)

        ' Marker sizes are set before the markers themselves.
        Me.Node_SetTailleMarqueurs(Donnees, p_rowTache)

        Me.Node_SetMarqueurs(Donnees, p_rowTache)

        'Inactif
        If Not Me._frmMain.Evidence Is Nothing AndAlso Me._frmMain.Evidence.Actif Then
            ' The inactive marking runs last and only while an active Evidence object exists on
            ' the main form.
            Me.Node_SetInactif(Donnees)
        End If


        oVcNode = Me._obj_Gantt.InsertNodeRecord(Donnees)

        ' Locked tasks get a fixed move mode. The Nothing check covers a failed insertion.
        If p_rowTache.FLAG_TACHE_VERROUILLEE AndAlso Not IsNothing(oVcNode) Then
            oVcNode.MoveMode = NETRONIC.XGantt.VcNodeMoveMode.gnmmFixed
        End If

        Return oVcNode
    End Function

    ''' <summary>
    ''' Deletes every outgoing link, then every incoming link, and finally the node itself, so the
    ''' chart is left with no links pointing at the removed node.
    ''' </summary>
    Protected Sub Chargement_Supprimer_1_Node(ByVal p_node As VcNode)

        Dim cKey As String
        Dim oLink As VcLink

        If Not p_node.OutgoingLinks.Count = 0 Then
            'On supprime les jonction
            For Each oLink In p_node.OutgoingLinks

                cKey = oLink.PredecessorNode.DataField(0) & "_" & oLink.SuccessorNode.DataField(0)
                oLink.Delete()

            Next
        End If


        If Not p_node.IncomingLinks.Count = 0 Then
            'On supprime les jonction
            For Each oLink In p_node.IncomingLinks

                cKey = oLink.PredecessorNode.DataField(0) & "_" & oLink.SuccessorNode.DataField(0)
                oLink.Delete()

            Next
        End If

        'Puis on supprime le node
        p_node.Delete()


    End Sub

    ''' <summary>
    ''' Adds the links of one task in both directions. Predecessor links are found by this task as
    ''' destination, and successor links by this task as source. Each link is added only when both
    ''' end tasks are visible, tested with no section or resource lists.
    ''' </summary>
    Protected Sub Chargement_Ajouter_Liens_du_Node(ByRef p_rowTache As dsTache1.TACHERow)

        Dim rowTacheLien As dsTache1.TACHERow

        '-------------------------------------------- liens prédecessors
        Dim linkRows As dsLien0.LIENRow()

        linkRows = Me._oPlanning.dsLien.LIEN.FindByID_TACHE_DESTINATION(p_rowTache.ID_TACHE)

        For Each rowLien As dsLien0.LIENRow In linkRows

            rowTacheLien = Me._oPlanning.dsTache.TACHE.FindByID_TACHE(rowLien.ID_TACHE_SOURCE)

            If Me._oFormStatus.Tache_Est_Visible(p_rowTache, Nothing, Nothing) AndAlso _
               Me._oFormStatus.Tache_Est_Visible(rowTacheLien, Nothing, Nothing) Then
                Me.Chargement_Ajouter_1_Lien(rowLien)
            End If

        Next



        '-------------------------------------------- Liens successeurs

        linkRows = Me._oPlanning.dsLien.LIEN.FindByID_TACHE_SOURCE(p_rowTache.ID_TACHE)

        For Each rowLien As dsLien0.LIENRow In linkRows

            rowTacheLien = Me._oPlanning.dsTache.TACHE.FindByID_TACHE(rowLien.ID_TACHE_DESTINATION)

            If Me._oFormStatus.Tache_Est_Visible(p_rowTache, Nothing, Nothing) AndAlso _
               Me._oFormStatus.Tache_Est_Visible(rowTacheLien, Nothing, Nothing) Then
                Me.Chargement_Ajouter_1_Lien(rowLien)
            End If

        Next

    End Sub

    ''' <summary>
    ''' Builds a 6-field string record. Field 0 is the key "source-destination", for example 12 and
    ''' 34 give "12-34"; fields 1 and 2 are the end task ids, 3 the link type, 4 the duration and 5
    ''' the constant 0. The numeric fields are converted to strings on assignment.
    ''' </summary>
    Protected Function Chargement_Ajouter_1_Lien(ByRef p_rowLien As dsLien0.LIENRow) As VcLink

        Dim oLink As VcLink
        Dim Donnees(5) As String

        Donnees(0) = p_rowLien.ID_TACHE_SOURCE & "-" & p_rowLien.ID_TACHE_DESTINATION
        Donnees(1) = p_rowLien.ID_TACHE_SOURCE
        Donnees(2) = p_rowLien.ID_TACHE_DESTINATION
        Donnees(3) = p_rowLien.TYPE_LIEN
        Donnees(5) = 0
        Donnees(4) = p_rowLien.DUREE_LIEN

        oLink = Me._obj_Gantt.InsertLinkRecord(Donnees)

        Return oLink

    End Function


#End Region

#Region " -------------------------------------------- Informations formulaires "

#End Region

End Class
