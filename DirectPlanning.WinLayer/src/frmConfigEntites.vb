' Edits the configuration of up to ten numbered entities, with one ctlConfigEntite control per
' entity kept in _olstConfigControles under keys 1 to 10 and a matching menu item at index
' number-1. Formulaire_Configurer snapshots five planning datasets, builds every control and then
' sets up the link checkboxes. The controls raise Decalage, Check, Confirmation, ChangeNom and
' Active events, and the handlers here use them to swap two entity positions, carry link checks up
' to higher-numbered entities, gate deactivation and keep names in sync. Saving calls each
' control's Controle_Sauvegarder. A declined or failed save, or an abandon, restores the snapshots
' by Clear followed by Merge.
#Region " Imports "

Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer
Imports CalreVo.Controls

#End Region

Public Class frmConfigEntites
    Inherits frmAdvConfigRoot

#Region " Déclaration des Membres "
    ''' <summary>
    ''' Entity numbers run from 1 to _MAXENTITE. The menu index for entity n is n-1 throughout the
    ''' form.
    ''' </summary>
    Private Const _MAXENTITE As Integer = 10
    ''' <summary>
    ''' Snapshot copies of the planning datasets. They are written only by Formulaire_Configurer and
    ''' read back by Formulaire_Saisie_Abandonner and by the rollback in
    ''' Formulaire_Saisie_Enregistrer.
    ''' </summary>
    Private _dsSavEntite As dsEntite0
    Private _dsSavTache As dsTache1

    Private _dsSavConfigEntite As dsConfigEntite0
    Private _dsSavModeAffichage As dsModeAffichage0
    Private _dsSavConfigMarqeur As dsConfigMarqueur0

#End Region

#Region " Constructeurs "
    ''' <summary>
    ''' The planning's datasets are edited in place by the controls, which is why
    ''' Formulaire_Configurer copies them before any editing.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, _
                    ByRef p_oPlanning As claAppPlanning)
        MyBase.New(p_oBag)

        'Cet appel est requis par le Concepteur de formulaire Windows.
        InitializeComponent()

        ' _oPlanning must be set before Formulaire_Configurer runs, because that method reads the
        ' planning's datasets first.
        _oPlanning = p_oPlanning
        Me._blnEnregistrementInverse = True
    End Sub
#End Region

#Region " Formulaire_Configurer "
    ''' <summary>
    ''' The order matters. Snapshots are taken before any control exists. All ten controls are
    ''' created before the base call. f_Initialisation_Liaisons runs last because it indexes
    ''' _olstConfigControles(2..10) directly and needs every key present.
    ''' </summary>
    Public Overrides Function Formulaire_Configurer _
                        (ByVal p_Mode As eModeSaisie) As Boolean

        Me.Cursor = Cursors.WaitCursor

        'sauvegarde des données
        Me._dsSavEntite = CType(Me._oPlanning.dsEntite.Copy, dsEntite0)
        Me._dsSavConfigEntite = CType(Me._oPlanning.dsConfigEntite.Copy, dsConfigEntite0)
        Me._dsSavTache = CType(Me._oPlanning.dsTache.Copy, dsTache1)
        Me._dsSavModeAffichage = CType(Me._oPlanning.dsModeAffichage.Copy, dsModeAffichage0)
        Me._dsSavConfigMarqeur = CType(Me._oPlanning.dsConfigMarqueur.Copy, dsConfigMarqueur0)

        ' The loop counter is the entity number 1..10. f_Creation_Controle takes a zero-based
        ' index, hence intBoucle - 1, and registers each control under key intBoucle.
        For intBoucle As Integer = 1 To _MAXENTITE
            '  Création des items du menu
            _oMenuListe.Add _
            (New MenuItem _
                (_oBag.Local.GetText(My.Resources.ID_RES, "_#1055", _
                  "Entité " & CStr(intBoucle)), ""))
            '  Création des contrôles du type ctlConfigEntite
            f_Creation_Controle(intBoucle - 1)

        Next intBoucle
        ' Marks menu item 0 (entity 1) as the selected entry.
        Me._oMenuListe.ListeElement(0).Actif = True

        'Appel de la méthode héritée
        MyBase.Formulaire_Configurer(p_Mode)

        ' Runs only after the loop has built all ten controls.
        f_Initialisation_Liaisons()
        ' Key 1 already exists at this point, so this call only redisplays entity 1's control and
        ' rewires its handlers. It does not create a second control.
        f_Creation_Controle(0)
        ' Set only after the whole build has succeeded. The rollback path clears it before
        ' rebuilding.
        Me._FormulaireCharge = True

        Me.Cursor = Cursors.Default
        Return True
    End Function
#End Region

#Region " GetTitre "
    ''' <summary>
    ''' Localised title, falling back to Me.Titre when no text exists under Code_Localisation.
    ''' </summary>
    Protected Overrides Function GetTitre() As String

        Return _oBag.Local.GetText(My.Resources.ID_RES, Me.Code_Localisation, Me.Titre)
    End Function
#End Region

#Region " Formulaire_Saisie_Enregistrer "
    ''' <summary>
    ''' blnOK starts as False. Answering No to the confirmation therefore takes the same rollback
    ''' path as a failed Formulaire_Sauvegarder.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Enregistrer _
        (ByVal p_Confirmer As Boolean) As Boolean

        Dim blnOK As Boolean
        Dim strMessage As String
        Dim strTitre As String

        'Demande de confirmation
        If (p_Confirmer = True) Then

            strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1530", _
                    "Etes-vous sûr de vouloir enregistrer ces valeurs ?")
            strTitre = _oBag.Local.GetText(My.Resources.ID_RES, Me.Code_Localisation, _
                        Me.Titre)

            If MessageBox.Show(Me, strMessage, strTitre, _
                    MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then

                ' Only a Yes answer saves. Any other result leaves blnOK at False.
                blnOK = Formulaire_Sauvegarder(Me._oPlanning)
            End If

        Else

            blnOK = Formulaire_Sauvegarder(Me._oPlanning)
        End If

        ' Rollback: hide the content, restore all five datasets from the snapshots, dispose every
        ' control, drop the ten menu items, and then rebuild the whole form from the restored
        ' data. The rebuild also takes fresh snapshots.
        If (blnOK = False) Then

            Me.UseWaitCursor = True
            splContenu.Panel1.Controls.Clear()
            splContenu.Visible = False
            Me.pnlListe.Visible = False
            If Not Me.Controls("pan_bas") Is Nothing Then
                Me.Controls("pan_bas").Visible = False
            End If
            Me.Refresh()
            Me.Cursor = Cursors.WaitCursor

            ' Clear followed by Merge replaces the table contents with the snapshot rows,
            ' including their row states.
            Me._oPlanning.dsEntite.Clear()
            Me._oPlanning.dsEntite.Merge(Me._dsSavEntite)
            Me._oPlanning.dsConfigEntite.Clear()
            Me._oPlanning.dsConfigEntite.Merge(Me._dsSavConfigEntite)
            Me._oPlanning.dsTache.Clear()
            Me._oPlanning.dsTache.Merge(Me._dsSavTache)

            Me._oPlanning.dsModeAffichage.Clear()
            Me._oPlanning.dsModeAffichage.Merge(Me._dsSavModeAffichage)
            Me._oPlanning.dsConfigMarqueur.Clear()
            Me._oPlanning.dsConfigMarqueur.Merge(Me._dsSavConfigMarqeur)

            Dim objTempCtlConfig As ctlConfigEntite

            ' Each control is disposed before the dictionary is cleared, so no control is left
            ' orphaned once its key is gone.
            For Each objTempCtlConfig In Me._olstConfigControles.Values
                objTempCtlConfig.Dispose()
            Next objTempCtlConfig

            Dim index As Integer
            ' Removing index 0 ten times empties the list of the ten items added by
            ' Formulaire_Configurer (0 To 9 matches _MAXENTITE = 10).
            For index = 0 To 9
                Me._oMenuListe.Remove(0)
            Next index

            Me._olstConfigControles.Clear()

            Me.Cursor = Cursors.Default

            ' Reset before the rebuild. Formulaire_Configurer sets it back to True when it
            ' succeeds.
            Me._FormulaireCharge = False
            ' If the rebuild fails, the method returns False with the panels still hidden.
            If (Me.Formulaire_Configurer _
                (eModeSaisie.Modification) = False) Then _
            Return False

            splContenu.Visible = True
            Me.pnlListe.Visible = True

            If Not Me.Controls("pan_bas") Is Nothing Then
                Me.Controls("pan_bas").Visible = True
            End If

            ' Restores the docking order after the panels were hidden and rebuilt.
            Me.pnlListe.SendToBack()
            Me.Controls("pan_bas").SendToBack()
            Me.splContenu.BringToFront()

            Me.Refresh()

            Me.UseWaitCursor = False

        Else
            ' Only a successful save empties the planning's history. The rollback path leaves it
            ' as it is.
            Me._oPlanning.Historique.Effacer_Tout()
        End If

        ' Set on both paths. A later Formulaire_Saisie_Abandonner therefore skips its own restore,
        ' which the rollback has already done when saving fails.
        Me._SaisieEnregistree = True
        Return blnOK
    End Function
#End Region

#Region " Formulaire_Saisie_Abandonner "
    ''' <summary>
    ''' The base abandon runs first. The datasets are then restored only if no save was attempted.
    ''' </summary>
    Protected Overrides Sub Formulaire_Saisie_Abandonner()

        MyBase.Formulaire_Saisie_Abandonner()
        Me.Cursor = Cursors.WaitCursor
        If Me._SaisieEnregistree = False Then
            'restauration des données
            Me._oPlanning.dsEntite.Clear()
            Me._oPlanning.dsEntite.Merge(Me._dsSavEntite)
            Me._oPlanning.dsConfigEntite.Clear()
            Me._oPlanning.dsConfigEntite.Merge(Me._dsSavConfigEntite)
            Me._oPlanning.dsTache.Clear()
            Me._oPlanning.dsTache.Merge(Me._dsSavTache)

            Me._oPlanning.dsModeAffichage.Clear()
            Me._oPlanning.dsModeAffichage.Merge(Me._dsSavModeAffichage)
            Me._oPlanning.dsConfigMarqueur.Clear()
            Me._oPlanning.dsConfigMarqueur.Merge(Me._dsSavConfigMarqeur)
        End If
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region " Formulaire_Sauvegarder "
    ''' <summary>
    ''' Works in two passes. The first pass saves controls whose Numero is greater than
    ''' Numero_Origine, walking keys from the count down to 1. The second pass saves the rest in
    ''' dictionary order. For example, after swapping entities 2 and 5, the control at key 5 (Numero
    ''' 5, origin 2) is saved in pass one and the one at key 2 in pass two. The first failure
    ''' returns False and leaves the remaining controls unsaved.
    ''' </summary>
    Protected Overrides Function Formulaire_Sauvegarder _
                (ByVal p_Planning As DirectPlanning.AppLayer.ClaAppPlanning) As Boolean

        Dim X As Integer

        For X = Me._olstConfigControles.Values.Count To 1 Step -1

            Dim p_ConfEntite As ctlConfigEntite
            ' X is used as a dictionary key, not a position. With ten controls the keys visited
            ' are 10, 9, …, 1.
            p_ConfEntite = CType(Me._olstConfigControles(X), ctlConfigEntite)
            If p_ConfEntite.Numero > p_ConfEntite.Numero_Origine Then
                If Not p_ConfEntite.Controle_Sauvegarder(p_Planning) Then _
                Return False
            End If
        Next X

        Dim objTmpConfEntiteRequiredField As ctlConfigEntite
        For Each objTmpConfEntiteRequiredField In Me._olstConfigControles.Values
            If objTmpConfEntiteRequiredField.Numero <= objTmpConfEntiteRequiredField.Numero_Origine Then
                If Not objTmpConfEntiteRequiredField.Controle_Sauvegarder(p_Planning) Then _
                Return False
            End If
        Next objTmpConfEntiteRequiredField

        Return True
    End Function
#End Region

#Region " Formulaire_Localiser "
    ''' <summary>
    ''' Menu labels come from each CONFIG_ENTITE row's LABEL_ENTITE. When no row exists for a
    ''' number, a localised "not configured" text with that number in %1 is used instead.
    ''' </summary>
    Protected Overrides Sub Formulaire_Localiser()
        Dim lo_ConfigEntiteRow As dsConfigEntite0.CONFIG_ENTITERow
        MyBase.Formulaire_Localiser()

        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1533", _
                "Configuration des entités")

        For u_Num_Entite As Integer = 1 To _MAXENTITE
            ' FindByNUM_ENTITE returns Nothing when no row has that entity number, which selects
            ' the fallback text.
            lo_ConfigEntiteRow = Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.FindByNUM_ENTITE(u_Num_Entite)
            If Not lo_ConfigEntiteRow Is Nothing Then
                Me._oMenuListe.ListeElement(u_Num_Entite - 1).Text = lo_ConfigEntiteRow.LABEL_ENTITE
            Else
                Me._oMenuListe.ListeElement(u_Num_Entite - 1).Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1191", _
                              "Entite %1 non configurée", CStr(u_Num_Entite))
            End If
        Next u_Num_Entite
        Me.lbl_Chargement.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1534", _
                                    "Chargement en cours...")
    End Sub
#End Region

#Region " f_Creation_Controle "
    ''' <summary>
    ''' p_index is zero-based, while the dictionary key and entity number are p_index + 1. An
    ''' existing control is redisplayed by passing Nothing. Otherwise a new control built for that
    ''' number is passed to f_AfficheControle. The cast below reads the control back from
    ''' _olstConfigControles by key.
    ''' </summary>
    Protected Overrides Function f_Creation_Controle _
            (ByVal p_index As Integer) As Boolean

        Dim lo_ControleCourant As ctlConfigEntite
        Dim p_oConfigEntite As dsConfigEntite0.CONFIG_ENTITERow

        Me.SuspendLayout()
        Me.splContenu.SuspendLayout()

        p_oConfigEntite = Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.FindByNUM_ENTITE(p_index + 1)

        'Affichage du contrôle
        If (Me._olstConfigControles.ContainsKey(p_index + 1)) Then
            If (Me.f_AfficheControle(p_index + 1, Nothing) = False) Then _
            Return False

        Else
            If (Me.f_AfficheControle _
            (p_index + 1, New ctlConfigEntite(Me._oBag, p_index + 1)) = False) Then _
            Return False
        End If

        ' Works for both branches above: it reads the control now stored under key p_index + 1.
        lo_ControleCourant = CType(Me._olstConfigControles(p_index + 1), ctlConfigEntite)

        '---Encapsulation des évènements

        RemoveHandler lo_ControleCourant.Decalage, AddressOf f_Decalage
        AddHandler lo_ControleCourant.Decalage, AddressOf f_Decalage

        RemoveHandler lo_ControleCourant.Check, AddressOf f_Check_Liaison
        AddHandler lo_ControleCourant.Check, AddressOf f_Check_Liaison

        RemoveHandler lo_ControleCourant.Confirmation, AddressOf f_Confirmation
        AddHandler lo_ControleCourant.Confirmation, AddressOf f_Confirmation

        RemoveHandler lo_ControleCourant.ChangeNom, AddressOf f_ChangeNom
        AddHandler lo_ControleCourant.ChangeNom, AddressOf f_ChangeNom

        RemoveHandler lo_ControleCourant.Active, AddressOf f_Active
        AddHandler lo_ControleCourant.Active, AddressOf f_Active

        ' Both shift arrows follow the control's EstActive state. The helpers themselves exclude
        ' the first and last numbers.
        Me.f_ActiveDecalageGauche(p_index + 1, lo_ControleCourant.EstActive)
        Me.f_ActiveDecalageDroite(p_index + 1, lo_ControleCourant.EstActive)

        Me.splContenu.ResumeLayout()
        Me.ResumeLayout()

        Return True
    End Function
#End Region

#Region " f_Initialisation_Liaisons "
    ''' <summary>
    ''' Sets the initial link checkboxes, where entity n can link to lower numbers 1..n-1. The first
    ''' pass walks from 10 down to 2. An active entity inherits the links of each linked entity
    ''' whose checkbox is enabled. An inactive entity has its number unchecked on every lower
    ''' entity. The second pass walks from 2 up to 10, unchecking links to inactive entities and
    ''' writing link labels from the names.
    ''' </summary>
    Private Sub f_Initialisation_Liaisons()

        Dim p_oEntiteLiee As ctlConfigEntite
        Dim p_oLiaison As ctlConfigEntite
        Dim p_oEntiteTmp As ctlConfigEntite
        Dim p_oCurrentEntite As ctlConfigEntite
        Dim intTmpNumEntiteLiee As Integer
        Dim intNumEntite As Integer
        Dim intTmpNumLiaison As Integer

        For intNumEntite = _MAXENTITE To 2 Step -1

            ' Indexes the dictionary directly. Every key from 2 to 10 must already exist.
            p_oEntiteLiee = _
            CType(Me._olstConfigControles(intNumEntite), ctlConfigEntite)

                If p_oEntiteLiee.EstActive Then

                    For intTmpNumEntiteLiee = intNumEntite - 1 To 1 Step -1

                        If (p_oEntiteLiee.GetCheck(intTmpNumEntiteLiee)) Then

                            If (p_oEntiteLiee.GetCheckActif(intTmpNumEntiteLiee)) Then

                                ' Example: entity 6 is active and has box 4 checked and enabled,
                                ' and entity 4 has box 2 checked. Entity 6 then gets box 2 set
                                ' with the flags (True, False, True).
                                p_oCurrentEntite = Me.f_GetEntite(intTmpNumEntiteLiee)

                                For intTmpNumLiaison = 1 To intTmpNumEntiteLiee - 1

                                    If p_oCurrentEntite.GetCheck(intTmpNumLiaison) Then
                                        p_oEntiteLiee.SetCheck(intTmpNumLiaison, True, False, True)
                                    End If
                                Next intTmpNumLiaison
                            End If

                        Else

                            ' An unchecked link is set again with the flags (False, True, True).
                            p_oEntiteLiee.SetCheck _
                            (intTmpNumEntiteLiee, False, True, True)

                        End If

                    Next intTmpNumEntiteLiee
                    ' The entity's own number is always left unchecked.
                    p_oEntiteLiee.SetCheck(intNumEntite, False, False, False)

                Else

                    For intTmpNumLiaison = 1 To intNumEntite - 1

                        p_oLiaison = Me.f_GetEntite(intTmpNumLiaison)

                        If Not p_oLiaison Is Nothing Then
                            p_oLiaison.SetCheck _
                            (intNumEntite, False, False, False)
                        End If
                    Next intTmpNumLiaison

                End If
            Next intNumEntite

        ' Runs after the first pass, so inheritance is finished before links to inactive entities
        ' are cleared. Each entity also gets the current name of every lower entity as its link
        ' label.
        For intNumEntiteActive As Integer = 2 To _MAXENTITE

            p_oEntiteTmp = Me.f_GetEntite(intNumEntiteActive)

            For intTmpNumEntite = 1 To intNumEntiteActive - 1
                p_oLiaison = Me.f_GetEntite(intTmpNumEntite)
                If p_oLiaison.EstActive = False Then
                    p_oEntiteTmp.SetCheck _
                    (intTmpNumEntite, False, False, False)
                End If
                If intTmpNumEntite = p_oEntiteTmp.Numero Then
                    p_oEntiteTmp.SetCheck _
                    (intTmpNumEntite, False, False, False)
                End If
                p_oEntiteTmp.SetTexteLiaison _
                            (intTmpNumEntite, p_oLiaison.Nom)

            Next intTmpNumEntite
        Next intNumEntiteActive

    End Sub
#End Region

#Region " f_Decalage "
    ''' <summary>
    ''' Handler for a control's shift request. If the destination entity is active, it shows an
    ''' error naming both numbers (%1 source, %2 destination) and changes nothing. Otherwise it
    ''' swaps the two entities, redisplays the control now at the destination and moves the menu
    ''' selection. For example, shifting 3 to 4 works only while 4 is inactive.
    ''' </summary>
    Private Sub f_Decalage(ByVal p_Num_Entite_Source As Integer, ByVal p_Num_Entite_Dest As Integer)

        If Me.f_TestEntiteActive(p_Num_Entite_Dest) Then

            Dim strMessage As String
            Dim strTitre As String

            strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1535", _
                "Impossible de décaler l'entité %1 car l'entite %2 est active", _
                p_Num_Entite_Source, p_Num_Entite_Dest)

            strTitre = _oBag.Local.GetText(My.Resources.ID_RES, "_#1536", _
                    "Erreur de Configuration")

            MessageBox.Show(Me, strMessage, strTitre, _
                MessageBoxButtons.OK, MessageBoxIcon.Error)

        Else

            ' Numbers outside 1.._MAXENTITE end the request silently.
            If (p_Num_Entite_Source < 1) Or (p_Num_Entite_Source > _MAXENTITE) Then _
            Exit Sub

            If (p_Num_Entite_Dest < 1) Or (p_Num_Entite_Dest > _MAXENTITE) Then _
            Exit Sub

            ' If the swap fails (source not valid or not saved), the view and menu are left
            ' unchanged.
            If Not Me.f_DecalerEntite(p_Num_Entite_Source, p_Num_Entite_Dest) Then _
            Exit Sub

            ' Converts back to the zero-based index that f_Creation_Controle expects.
            Me.f_Creation_Controle(p_Num_Entite_Dest - 1)

            Me._oMenuListe.ListeElement(p_Num_Entite_Source - 1).Actif = False
            Me._oMenuListe.ListeElement(p_Num_Entite_Dest - 1).Actif = True
            Me._oMenuListe.Refresh()

        End If
    End Sub
#End Region

#Region " f_DecalerEntite "
    ''' <summary>
    ''' Swaps entities p_Num_Entite_Source and p_Num_Entite_Dest. The source control must first
    ''' validate and save. The steps are then: swap the control numbers and dictionary keys, flush
    ''' both management classes, adjust the source's CONFIG_ENTITE row, unload both classes, call
    ''' Decaler, reload each class under its new number, revalidate, and update the link checkboxes
    ''' on every entity.
    ''' </summary>
    Private Function f_DecalerEntite(ByVal p_Num_Entite_Source As Integer, _
                                    ByVal p_Num_Entite_Dest As Integer) As _
                                    Boolean

        Dim p_oAppGestionConfigEntite As claAppGestionConfigEntite

        Dim p_oCtrlSource As ctlConfigEntite, p_oCtrlDest As ctlConfigEntite

        p_oAppGestionConfigEntite = New claAppGestionConfigEntite(Me._oBag, Me._oPlanning)

        Me.Cursor = Cursors.WaitCursor

        If (p_Num_Entite_Source < 1) Or (p_Num_Entite_Source > _MAXENTITE) Then
            Me.Cursor = Cursors.Default
            Return False
        End If

        If (p_Num_Entite_Dest < 1) Or (p_Num_Entite_Dest > _MAXENTITE) Then
            Me.Cursor = Cursors.Default
            Return False
        End If

        p_oCtrlSource = CType(Me._olstConfigControles(p_Num_Entite_Source), ctlConfigEntite)
        p_oCtrlDest = CType(Me._olstConfigControles(p_Num_Entite_Dest), ctlConfigEntite)

        ' Nothing has been changed yet if validation or saving fails here. The method returns
        ' False and the caller stops.
        If p_oCtrlSource.Controle_Valider(Me._oPlanning) = False Then
            Me.Cursor = Cursors.Default
            Return False
        End If
        If p_oCtrlSource.Controle_Sauvegarder(Me._oPlanning) = False Then
            Me.Cursor = Cursors.Default
            Return False
        End If

        ' A dictionary key cannot be changed in place, so both entries are removed and re-added.
        ' Afterwards key p_Num_Entite_Source holds the former destination control and the reverse.
        p_oCtrlSource.Numero = p_Num_Entite_Dest
        p_oCtrlDest.Numero = p_Num_Entite_Source
        Me._olstConfigControles.Remove(p_Num_Entite_Source)
        Me._olstConfigControles.Remove(p_Num_Entite_Dest)
        Me._olstConfigControles.Add(p_Num_Entite_Source, p_oCtrlDest)
        Me._olstConfigControles.Add(p_Num_Entite_Dest, p_oCtrlSource)

            ' Updates the menu text and the link labels on higher entities for both new positions.
            Me.f_ChangeNom(p_Num_Entite_Source, p_oCtrlDest.Nom)
            Me.f_ChangeNom(p_Num_Entite_Dest, p_oCtrlSource.Nom)

        Dim p_IntIndex As Integer
        ' The two branches differ only in the order of the two Enregistrer calls. When moving up,
        ' the destination's class is flushed first. When moving down, the source's class is
        ' flushed first.
        If p_Num_Entite_Source < p_Num_Entite_Dest Then
            If Not p_oCtrlDest.ClasseGestion Is Nothing AndAlso CType(p_oCtrlDest.ClasseGestion, claAppGestionRoot).EstCharger Then
                p_oCtrlDest.ClasseGestion.Enregistrer()
            End If
            If Not p_oCtrlSource.ClasseGestion Is Nothing AndAlso CType(p_oCtrlSource.ClasseGestion, claAppGestionRoot).EstCharger Then
                p_oCtrlSource.ClasseGestion.Enregistrer()
            End If
            ' Applies when the source record was loaded under the source number, is not a new row,
            ' and no Deleted CONFIG_ENTITE row exists yet for that number. A new row for that
            ' number is then added, accepted and deleted, which leaves a row in the Deleted state
            ' under the old number. The Select on DataViewRowState.Deleted keeps this from being
            ' done twice.
            If CType(p_oCtrlSource.ClasseGestion, claAppGestionRoot).EstCharger AndAlso _
                p_oCtrlSource.ClasseGestion.Numero_Origine = p_Num_Entite_Source AndAlso _
                p_oCtrlSource.ClasseGestion.Enregistrement.RowState <> DataRowState.Added AndAlso _
                Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.Select("NUM_ENTITE = " & p_Num_Entite_Source, "", DataViewRowState.Deleted).Length = 0 Then

                Dim p_oRow As dsConfigEntite0.CONFIG_ENTITERow
                p_oRow = Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.InitNewRow(p_Num_Entite_Source)
                Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.AddCONFIG_ENTITERow(p_oRow)
                p_oRow.AcceptChanges()
                p_oRow.Delete()
            End If
            ' A record not yet in the table is attached to CONFIG_ENTITE so that the following
            ' row-state calls apply to a row of the table.
            If CType(p_oCtrlSource.ClasseGestion, claAppGestionRoot).EstCharger AndAlso _
                p_oCtrlSource.ClasseGestion.Enregistrement.RowState = DataRowState.Detached Then
                Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.AddCONFIG_ENTITERow(p_oCtrlSource.ClasseGestion.Enregistrement)
            End If
            ' DataRow.SetAdded only works on an Unchanged row, so AcceptChanges runs first. The
            ' record ends in the Added state whatever its previous state was.
            If CType(p_oCtrlSource.ClasseGestion, claAppGestionRoot).EstCharger Then

                p_oCtrlSource.ClasseGestion.Enregistrement.AcceptChanges()
                p_oCtrlSource.ClasseGestion.Enregistrement.SetAdded()

            End If

        Else
            If Not p_oCtrlSource.ClasseGestion Is Nothing AndAlso CType(p_oCtrlSource.ClasseGestion, claAppGestionRoot).EstCharger Then
                p_oCtrlSource.ClasseGestion.Enregistrer()
            End If
            If Not p_oCtrlDest.ClasseGestion Is Nothing AndAlso CType(p_oCtrlDest.ClasseGestion, claAppGestionRoot).EstCharger Then
                p_oCtrlDest.ClasseGestion.Enregistrer()
            End If
            If CType(p_oCtrlSource.ClasseGestion, claAppGestionRoot).EstCharger AndAlso _
                p_oCtrlSource.ClasseGestion.Numero_Origine = p_Num_Entite_Source AndAlso _
                p_oCtrlSource.ClasseGestion.Enregistrement.RowState <> DataRowState.Added AndAlso _
                Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.Select("NUM_ENTITE = " & p_Num_Entite_Source, "", DataViewRowState.Deleted).Length = 0 Then

                Dim p_oRow As dsConfigEntite0.CONFIG_ENTITERow
                p_oRow = Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.InitNewRow(p_Num_Entite_Source)
                Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.AddCONFIG_ENTITERow(p_oRow)
                p_oRow.AcceptChanges()
                p_oRow.Delete()

            End If
            If CType(p_oCtrlSource.ClasseGestion, claAppGestionRoot).EstCharger AndAlso _
                p_oCtrlSource.ClasseGestion.Enregistrement.RowState = DataRowState.Detached Then
                Me._oPlanning.dsConfigEntite.CONFIG_ENTITE.AddCONFIG_ENTITERow(p_oCtrlSource.ClasseGestion.Enregistrement)
            End If
            If CType(p_oCtrlSource.ClasseGestion, claAppGestionRoot).EstCharger Then
                p_oCtrlSource.ClasseGestion.Enregistrement.AcceptChanges()
                p_oCtrlSource.ClasseGestion.Enregistrement.SetAdded()
            End If
        End If


        ' Both classes are unloaded before Decaler runs. They are then reloaded crosswise: the
        ' former destination control loads the source number and the former source control loads
        ' the destination number.
        If Not p_oCtrlDest.ClasseGestion Is Nothing Then p_oCtrlDest.ClasseGestion.Decharger()
        If Not p_oCtrlSource.ClasseGestion Is Nothing Then p_oCtrlSource.ClasseGestion.Decharger()


        Me.Cursor = Cursors.WaitCursor
        ' Called with the original source and destination numbers, after both controls and
        ' dictionary keys have already been swapped.
        p_oAppGestionConfigEntite.Decaler(p_Num_Entite_Source, p_Num_Entite_Dest)

        If Not p_oCtrlDest.ClasseGestion Is Nothing Then p_oCtrlDest.ClasseGestion.Charger(p_Num_Entite_Source)
        If Not p_oCtrlSource.ClasseGestion Is Nothing Then p_oCtrlSource.ClasseGestion.Charger(p_Num_Entite_Dest)

        If p_Num_Entite_Source < p_Num_Entite_Dest Then
            ' Revalidates both controls against the planning as it stands after the move and
            ' reload.
            p_oCtrlDest.Controle_Valider(Me._oPlanning)
            p_oCtrlSource.Controle_Valider(Me._oPlanning)
        Else
            p_oCtrlDest.Controle_Valider(Me._oPlanning)
            p_oCtrlSource.Controle_Valider(Me._oPlanning)
        End If


        ' Link updates run in this order: entities above the destination are marked active,
        ' ChangeCheck swaps the two numbers in every control's link checkboxes, and then entities
        ' above the source are marked inactive.
        Me.f_Active(p_Num_Entite_Dest, True)

        ' Indexes keys 1..10 directly. All ten controls must be present.
        For p_IntIndex = 1 To _MAXENTITE
            CType(Me._olstConfigControles(p_IntIndex), ctlConfigEntite).ChangeCheck(p_Num_Entite_Source, p_Num_Entite_Dest)
        Next

        Me.f_Active(p_Num_Entite_Source, False)
        p_oCtrlDest.Refresh()
        p_oCtrlSource.Refresh()

        Me.Cursor = Cursors.Default

        Return True
    End Function
#End Region

#Region " f_TestEntiteActive "
    ''' <summary>
    ''' Returns True only when a control exists for that number and is active. Unknown numbers
    ''' return False.
    ''' </summary>
    Private Function f_TestEntiteActive(ByVal p_Num_Entite As Integer)
        Dim p_oCtrlConfig As ctlConfigEntite

        Dim p_blnEstActive As Boolean = False

        If Me._olstConfigControles.ContainsKey(p_Num_Entite) Then
            p_oCtrlConfig = CType(Me._olstConfigControles(p_Num_Entite), ctlConfigEntite)

            If Not p_oCtrlConfig Is Nothing AndAlso p_oCtrlConfig.EstActive Then
                Return True
            End If
        End If

        Return p_blnEstActive

    End Function

#End Region

#Region " gestion du déclage "
    ''' <summary>
    ''' The last number (_MAXENTITE) has no right neighbour and is skipped. Otherwise the right
    ''' arrow is enabled exactly when the control is active.
    ''' </summary>
    Private Sub f_ActiveDecalageDroite(ByVal p_Num_Entite As Integer, ByVal p_blnActif As Boolean)

        If p_Num_Entite >= _MAXENTITE Then _
        Exit Sub

        If Me._olstConfigControles.ContainsKey(p_Num_Entite) Then

            Dim p_oConfigEntite As ctlConfigEntite = _
            CType(Me._olstConfigControles(p_Num_Entite), ctlConfigEntite)

            If p_oConfigEntite.EstActive Then
                p_oConfigEntite.DecalerDroite = True
            Else
                p_oConfigEntite.DecalerDroite = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Number 1 has no left neighbour and is skipped. Otherwise the left arrow is enabled exactly
    ''' when the control is active.
    ''' </summary>
    Private Sub f_ActiveDecalageGauche(ByVal p_Num_Entite As Integer, ByVal p_blnActif As Boolean)

        If p_Num_Entite <= 1 Then _
        Exit Sub

        If Me._olstConfigControles.ContainsKey(p_Num_Entite) Then

            Dim p_oConfigEntite As ctlConfigEntite = _
            CType(Me._olstConfigControles(p_Num_Entite), ctlConfigEntite)

            If p_oConfigEntite.EstActive Then
                p_oConfigEntite.DecalerGauche = True
            Else
                p_oConfigEntite.DecalerGauche = False
            End If
         End If
    End Sub
#End Region

#Region " f_ChangeActive "
    Private Sub f_Check_Liaison(ByVal p_Num_Entite As Integer, _
            ByVal p_Num_Entite_Liaison As Integer, _
            ByVal p_blnCheck As Boolean, _
            ByRef e As EventConfigConfirmation)
        'par defaut :
        'p_Num_Entite est celle dont on veut dééplier la liaison
        'p_Num_Entite_Liaison est l'entité à lier ou délier

        Dim p_oConfigEntite As ctlConfigEntite, p_oConfigEntiteLiaison As ctlConfigEntite
        Dim p_BoolCheck As Boolean
        Dim p_oEntiteSup As ctlConfigEntite
        Dim p_oEntiteTmp As ctlConfigEntite
        Dim intBoucle As Integer
        Dim intBoucleEntite As Integer

        ' p_oConfigEntiteLiaison and p_oEntiteSup are both the control of p_Num_Entite_Liaison.
        p_oConfigEntite = Me.f_GetEntite(p_Num_Entite)
        p_oConfigEntiteLiaison = Me.f_GetEntite(p_Num_Entite_Liaison)
        p_oEntiteSup = Me.f_GetEntite(p_Num_Entite_Liaison)

        ' Linking to an inactive entity is refused through e.Cancel. Otherwise each number k from
        ' 1 to p_Num_Entite_Liaison that the linked entity has checked is set on p_Num_Entite.
        ' Checking always applies. Unchecking clears k only when f_Controle_Entite_Liee_Differente
        ' finds no other enabled link that already brings k in.
        If p_oEntiteSup.EstActive Then
            'si ctl active
            For intBoucle = 1 To p_Num_Entite_Liaison
                'on place p_Entitè_liaison comme étant checked

                If p_oEntiteSup.GetCheck(intBoucle) Then

                    If (p_blnCheck) OrElse ((p_blnCheck = False) And _
                        Me.f_Controle_Entite_Liee_Differente(p_Num_Entite, _
                        p_Num_Entite_Liaison, intBoucle)) Then
                        'Liaison controleLiaison
                        p_oConfigEntite.SetCheck(intBoucle, p_blnCheck, _
                                                        Not p_blnCheck, True)
                    End If
                End If
            Next intBoucle

        Else

            ' e is passed ByRef, so Cancel is seen by the control that raised the event.
            e.Cancel = True
            Exit Sub

        End If

        ' Propagation upward: every higher active entity that links to p_Num_Entite copies
        ' p_Num_Entite's states for 1..p_Num_Entite_Liaison. Boxes already checked and enabled are
        ' left alone. For example, if 8 links to 6 and 6 just gained box 2, entity 8 gets box 2 as
        ' well.
        For intBoucleEntite = p_Num_Entite + 1 To _MAXENTITE
            p_oEntiteTmp = Me.f_GetEntite(intBoucleEntite)

            If p_oEntiteTmp.EstActive And p_oEntiteTmp.GetCheck(p_Num_Entite) Then
                For intBoucle = 1 To p_Num_Entite_Liaison

                    p_BoolCheck = p_oConfigEntite.GetCheck(intBoucle)

                    If Not (p_oEntiteTmp.GetCheckActif(intBoucle) And _
                    p_oEntiteTmp.GetCheck(intBoucle)) Then
                        p_oEntiteTmp.SetCheck(intBoucle, p_BoolCheck, _
                        Not p_BoolCheck, True)
                    End If

                Next intBoucle
            End If
        Next intBoucleEntite

    End Sub
#End Region

#Region " f_ChangeNom "
    ''' <summary>
    ''' Menu item n-1 is renamed only when the list already holds at least n items. Every higher
    ''' entity's link label for number n is then updated.
    ''' </summary>
    Private Sub f_ChangeNom(ByVal p_Num_Entite As Integer, _
            ByVal p_Nom As String)
        If Me._oMenuListe.ListeElement.Count >= p_Num_Entite Then
            Me._oMenuListe.ListeElement(p_Num_Entite - 1).Text = p_Nom
        End If

        For intBoucleEntite = p_Num_Entite + 1 To _MAXENTITE

            f_GetEntite(intBoucleEntite).SetTexteLiaison(p_Num_Entite, p_Nom)
        Next intBoucleEntite

        Me.Refresh()
    End Sub
#End Region

#Region " f_Active "

    ''' <summary>
    ''' EstActive is read before Controle_Valider runs. That earlier state and p_blnActif are passed
    ''' to SetCheck, which unchecks box p_Num_Entite on every higher entity.
    ''' </summary>
    Private Sub f_Active(ByVal p_Num_Entite As Integer, ByVal p_blnActif As Boolean)

        Dim p_blnTempActive As Boolean

        p_blnTempActive = f_GetEntite(p_Num_Entite).EstActive

        If Not f_GetEntite(p_Num_Entite).EstActive Then
            f_GetEntite(p_Num_Entite).Controle_Valider(Me._oPlanning)
        End If

        For intBoucle = p_Num_Entite + 1 To _MAXENTITE
            f_GetEntite(intBoucle).SetCheck(p_Num_Entite, False, p_blnActif, p_blnTempActive)
        Next intBoucle
    End Sub

#End Region

#Region " f_GetEntite "
    ''' <summary>
    ''' Returns Nothing when no control is registered under that number.
    ''' </summary>
    Private Function f_GetEntite(ByVal p_Num_Entite As Integer) As ctlConfigEntite
        Dim p_ctlRetour As ctlConfigEntite = Nothing
        If Me._olstConfigControles.ContainsKey(p_Num_Entite) Then
            p_ctlRetour = CType(Me._olstConfigControles(p_Num_Entite), ctlConfigEntite)
        End If

        Return p_ctlRetour

    End Function
#End Region

#Region " f_Confirmation "
    ''' <summary>
    ''' Routes a confirmation request according to the type of e.Objet. A checkbox (using e.Numero)
    ''' or an integer (the number itself) asking to deactivate an entity is cancelled when
    ''' Action_Controler_Desactivation_Entite refuses. A zone-deletion request sets Cancel to the
    ''' result of f_Controle_Donnee_Zone_Parametrable_Vide for that entity and zone.
    ''' </summary>
    Private Sub f_Confirmation(ByRef e As EventConfigConfirmation)

        If TypeOf e.Objet Is VSCheckBox Then
            If e.TypeConfirmation = eTypeConfirmation.Desactiver_Entite Then
                e.Cancel = Not Me.Action_Controler_Desactivation_Entite(e.Numero)
            End If

        ElseIf TypeOf e.Objet Is ctlZoneParametrable Then
            If e.TypeConfirmation = eTypeConfirmation.Supprimer_Zone_Parametrable Then
                e.Cancel = Me.f_Controle_Donnee_Zone_Parametrable_Vide(e.Numero, _
                    CType(e.Objet, ctlZoneParametrable).Numero_Zone())
            End If
        ElseIf TypeOf e.Objet Is Integer Then
            If e.TypeConfirmation = eTypeConfirmation.Desactiver_Entite Then
                e.Cancel = Not Me.Action_Controler_Desactivation_Entite(CType(e.Objet, Integer))
            End If
        End If

    End Sub

#End Region

#Region " f_Controle_Donnee_Zone_Parametrable_Vide "

    ''' <summary>
    ''' Returns the Boolean result of ENTITE.ZoneParametrableVide for the entity and zone numbers.
    ''' </summary>
    Private Function f_Controle_Donnee_Zone_Parametrable_Vide(ByVal p_Num_Entite As Integer,
                                                              ByVal p_Num_Zone As Integer)
        If Not Me._oPlanning.dsEntite.ENTITE.ZoneParametrableVide(p_Num_Entite, p_Num_Zone) Then
            Return False
        End If

        Return True

    End Function

#End Region

#Region " Action_Controler_Desactivation_Entite "

    ''' <summary>
    ''' Returns True to allow deactivation. The checks run in order and stop at the first refusal,
    ''' each with its own message: the entity's configuration must load (if it does not,
    ''' deactivation is allowed at once), no active entity may be linked to it,
    ''' Controle_Suppression_Possible must pass, and if ENTITE holds rows for it the user must
    ''' confirm the data loss.
    ''' </summary>
    Private Function Action_Controler_Desactivation_Entite _
            (ByVal p_Num_Entite As Integer) As Boolean

        Dim p_oAppGestionDonnee As AppLayer.claAppDonnee
        Dim p_oAppGestionConfigEntite As claAppGestionConfigEntite
        Dim p_blnGestionConfigEntiteCharge As Boolean


        p_oAppGestionDonnee = New AppLayer.claAppDonnee(Me._oBag, Me._oPlanning)
        p_oAppGestionConfigEntite = New claAppGestionConfigEntite(Me._oBag, Me._oPlanning)

        ' Controle_Suppression_Possible takes no argument and is called later on this same
        ' instance, after this Charger.
        p_blnGestionConfigEntiteCharge = p_oAppGestionConfigEntite.Charger(p_Num_Entite)

        If (p_blnGestionConfigEntiteCharge = False) Then
            Return True
        End If

        Dim p_oEntiteConfig As ctlConfigEntite
        ' The message names the first active entity found that links to this one.
        For Each p_oEntiteConfig In Me._olstConfigControles.Values

            If p_oEntiteConfig.EstActive AndAlso _
                p_oEntiteConfig.Estliee(p_Num_Entite) Then

                MessageBox.Show(Me, _
                    _oBag.Local.GetText(My.Resources.ID_RES, "_#1537", _
                                            "Impossible de désactiver cette entité, car elle est liée à l'entité %1", p_oEntiteConfig.Numero), _
                                            _oBag.Local.GetText(My.Resources.ID_RES, "_#0031", "Désactivation d'une entité"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                Return False
            End If

        Next p_oEntiteConfig

        'Controle que l'entité n'est pas utilisée ailleurs

        If Not p_oAppGestionConfigEntite.Controle_Suppression_Possible _
                                                                () Then

            ' Shows the instance's Dernier_Message as the reason for refusing.
            MessageBox.Show(Me, _
                p_oAppGestionConfigEntite.Dernier_Message, _
                _oBag.Local.GetText(My.Resources.ID_RES, "_#0031", "Désactivation d'une entité"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return False

        End If
        'Controle que l'entité ne contient pas de donnees
        If _oPlanning.dsEntite.ENTITE.Select("NUM_ENTITE = " & p_Num_Entite).Length <> 0 AndAlso _
           MessageBox.Show(Me, _
            _oBag.Local.GetText(My.Resources.ID_RES, "_#1538", _
                    "Attention, en désactivant cette entité, vous allez perdre toutes " & _
                    "les données qu'elle contient.%/%/Confirmez-vous cette suppression ?"), _
            _oBag.Local.GetText(My.Resources.ID_RES, "_#1539", _
                    "Désactivation d'une entité"), MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then

            Return False
        End If


        Return True
    End Function

#End Region

#Region " f_Controle_Entite_Liee_Differente "

    'p_intNumEntite : l'entite dont on veut connaitre les dependances

    Private Function f_Controle_Entite_Liee_Differente(ByVal p_intNumEntite As Integer, ByVal p_intNumEntiteCheck As Integer, ByVal p_intNumEntiteDependence As Integer)


        Dim p_oConfigEntite As ctlConfigEntite
        Dim p_oConfigEntiteLiaison As ctlConfigEntite
        Dim intBoucle As Integer

        ' Scans p_intNumEntite's link boxes from 9 down to 1, skipping p_intNumEntiteCheck.
        ' Returns False as soon as another checked and enabled link points to an entity that
        ' itself has p_intNumEntiteDependence checked. For example, entity 7 is unchecking 5 while
        ' it also links to 3, and 3 has 2 checked: the result is False, so 7 keeps box 2.
        p_oConfigEntite = f_GetEntite(p_intNumEntite)

        ' 9 is the highest number an entity can link down to, since links go only to lower numbers
        ' and the top entity is 10.
        For intBoucle = 9 To 1 Step -1
            If intBoucle <> p_intNumEntiteCheck Then

                If p_oConfigEntite.GetCheck(intBoucle) And p_oConfigEntite.GetCheckActif(intBoucle) Then
                    p_oConfigEntiteLiaison = f_GetEntite(intBoucle)
                    If (intBoucle <> p_intNumEntiteCheck) Then
                        'on controle que l'entite liee à la precedente n'est pas deja liee 
                        If p_oConfigEntiteLiaison.GetCheck(p_intNumEntiteDependence) Then
                            'il y a deja une liaison donc rien a rajouter
                            Return False
                        End If
                    End If

                End If
            End If
        Next intBoucle


        ' No other link supplies the dependency, so the caller may clear it.
        Return True


    End Function

#End Region

End Class
