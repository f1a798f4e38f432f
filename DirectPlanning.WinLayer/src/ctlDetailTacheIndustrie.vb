' Edits one industrial planning task in a Windows Forms user control that a host drives through
' IDetailTacheBase. Charger binds a claAppGestionTache and copies its fields into the child
' controls, and Localiser sets the translated captions. Control_Agencer and Verrouiller decide
' what is visible and editable, and Actualise_Affichage re-reads chosen groups of fields from the
' task. User edits flow the other way: each control's Validated, CheckChange or CheckedChanged
' handler writes straight into the task, so Sauvegarder has nothing left to do. The shared flag
' _blnActionEnCours marks programmatic updates, and most handlers do nothing while it is set, so
' the control's own refreshes are not written back into the task.
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports CalreVo.Kernel
Imports CalreVo.Controls
Imports System.Drawing.Drawing2D
Imports DirectPlanning.AppLayer

Imports CalreVo.Controls.VsCodeLibellePicker
Public Class ctlDetailTacheIndustrie
    Implements IDetailTacheBase

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Builds the control without a bag or planning. _obag is assigned only by the other
    ''' constructor, and _oPlanning only later by Charger, so every path that reads localized texts
    ''' through _obag needs the constructor that takes the bag.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.Raz_Controle()
        ' The drag flag starts cleared and the guard starts set, so no user-edit handler that
        ' tests the guard writes to the task until Charger has bound one and cleared the guard.
        _blnPrgDown = False
        _blnActionEnCours = True

    End Sub

    ''' <summary>
    ''' Same setup, but also keeps the bag and the planning. The bag serves localized texts, detail
    ''' forms and pickers; the planning holds the datasets and the registry settings.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByVal p_oPlanning As AppLayer.ClaAppPlanning)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _obag = p_oBag
        _oPlanning = p_oPlanning

        'Add any initialization after the InitializeComponent() call.
        Me.Raz_Controle()
        _blnPrgDown = False
        _blnActionEnCours = True
    End Sub

#End Region

    ''' <summary>
    ''' Planning context: the datasets fed to the pickers, registry flags such as
    ''' Mode_Temps_Transition, the input mode and the current user.
    ''' </summary>
    Private _oPlanning As AppLayer.ClaAppPlanning
    Private _obag As claBag
    ''' <summary>
    ''' Task being edited, set only by Charger. Several handlers dereference it without a null
    ''' check, so they rely on Charger having run first.
    ''' </summary>
    Private _oClasseGestion As claAppGestionTache
    ''' <summary>
    ''' Re-entrancy guard, set while the control itself is writing into its child controls. Change
    ''' handlers that test it ignore those writes, so they are not pushed back into the task.
    ''' </summary>
    Private _blnActionEnCours As Boolean
    ''' <summary>
    ''' Set by a mouse press on the progress header and cleared on release; mouse moves change the
    ''' progress only while it is set.
    ''' </summary>
    Private _blnPrgDown As Boolean


#Region " Evènements publiés par ce contrôle "

    ''' <summary>
    ''' Raised by Action_Verrouiller with the lock state the task actually kept after the change,
    ''' not the state that was clicked.
    ''' </summary>
    Public Event Change_Verrou(ByRef sender As Object, ByVal p_blnVerrou As Boolean) Implements IDetailTacheBase.Change_Verrou
    ''' <summary>
    ''' Raised only when the to-plan checkbox raises its Load event, carrying its checked state at
    ''' that moment.
    ''' </summary>
    Public Event Change_Planifier(ByRef sender As Object, ByVal p_blnPlanifier As Boolean) Implements IDetailTacheBase.Change_Planifier
    ''' <summary>
    ''' Forwarded from the resource picker before its code changes. e is passed by reference, so a
    ''' handler of this event can cancel the change through it.
    ''' </summary>
    Public Event Change_Code_Ressource(ByRef sender As Object, ByRef e As CalreVo.Controls.VsCodeLibellePicker.eventCancelCodeLibelle) Implements IDetailTacheBase.Change_Code_Ressource
    Public Event Change_Code_Activite(ByRef sender As Object, ByRef e As CalreVo.Controls.VsCodeLibellePicker.eventCancelCodeLibelle) Implements IDetailTacheBase.Change_Code_Activite
    ''' <summary>
    ''' Marker numbers run from 1 to 10 across both strips; clicks on the vertical strip are
    ''' renumbered before this is raised.
    ''' </summary>
    Public Event ClickMarqueur(ByVal sender As Object, ByVal e As EventClickMarqueurTache) Implements IDetailTacheBase.ClickMarqueur


#End Region

#Region " Propriétés publiques "


#End Region

#Region " Actions sur le contrôle "

#Region " Fonctions / Actions - Générales "

    ''' <summary>
    ''' Pushes the checkbox value into the task, then reads back what the task kept, which can
    ''' differ from the click. The box is re-synced under the guard so it shows the task's value.
    ''' The routine always ends with the guard cleared, whatever its value on entry, and listeners
    ''' receive the task's value.
    ''' </summary>
    Private Sub Action_Verrouiller()
        _oClasseGestion.Verrouiller = chk_Verrouille.Checked
        Me._blnActionEnCours = True
        chk_Verrouille.Checked = _oClasseGestion.Verrouiller
        Me._blnActionEnCours = False
        RaiseEvent Change_Verrou(Me, _oClasseGestion.Verrouiller)
    End Sub

    ''' <summary>
    ''' Shows the transition block by widening the left panel to 222 pixels with its lower part
    ''' visible, or hides it by narrowing the panel to 111 with that part hidden. Control_Agencer
    ''' uses the same two widths.
    ''' </summary>
    Private Sub Action_Transition_Cochee()
        If chk_Transition.Checked Then
            pnl_General_Gauche.Width = 222
            pnl_General_Gauche_Bas.Visible = True
        Else
            chk_Transition.Checked = False
            pnl_General_Gauche.Width = 111
            pnl_General_Gauche_Bas.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' There is no guard test on this path, so programmatic changes to the box made by Charger or
    ''' Actualise_Affichage also call Planifier or Non_Planifier on the task when they change the
    ''' value.
    ''' </summary>
    Private Sub Action_A_Planifier()
        If chk_APlanifier.Checked Then
            _oClasseGestion.Non_Planifier()
        Else
            _oClasseGestion.Planifier()
        End If
    End Sub

#End Region

#Region " Actions / Evènements sur les contrôles - Ressource / Activité "

    ''' <summary>
    ''' Lets the host veto a resource change before the picker applies it.
    ''' </summary>
    Private Sub ctl_Ressource_AvantChangement_Code(ByRef sender As Object, ByRef e As eventCancelCodeLibelle) Handles ctl_Ressource.Avant_Changement_Code
        RaiseEvent Change_Code_Ressource(Me, e)
    End Sub

    ''' <summary>
    ''' Only user changes are handled. The task is asked to take the new resource code; if it
    ''' refuses, the picker is reset to the task's current resource, or blanked if none is loaded,
    ''' so it never shows a resource the task does not hold. Control_Agencer runs in both cases to
    ''' re-derive visibility and locking from the task's state.
    ''' </summary>
    Private Sub ctl_Ressource_Changement_Code(ByRef sender As Object, ByRef e As System.EventArgs) Handles ctl_Ressource.Changement_Code
        If Not Me._blnActionEnCours Then
            If Not _oClasseGestion.ChangeCodeRessource(ctl_Ressource.GetCode, True, Windows.Forms.DialogResult.No) Then
                'Actualise la valeur du controle si l'action de changer la ressource a échouée
                If _oClasseGestion.Ressource.EstCharger Then
                    ctl_Ressource.SetCode(_oClasseGestion.Code_Ressource)
                    ctl_Ressource.SetLibelle(_oClasseGestion.Ressource.Enregistrement.LIB_RESSOURCE)
                Else
                    ctl_Ressource.SetCode(String.Empty)
                    ctl_Ressource.SetLibelle(String.Empty)
                End If
            End If
            Me.Control_Agencer()
        End If
    End Sub

    Private Sub ctl_Ressource_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ctl_Ressource.KeyDown
    End Sub

    ''' <summary>
    ''' Same veto hook as for the resource, for the operation picker.
    ''' </summary>
    Private Sub ctl_Activite_Avant_Changement_Code(ByRef sender As Object, ByRef e As eventCancelCodeLibelle) Handles ctl_Activite.Avant_Changement_Code
        RaiseEvent Change_Code_Activite(Me, e)
    End Sub

    ''' <summary>
    ''' Runs when one of the three pickers creates its selection list, and swaps in a specialised
    ''' picker form with preset filter options. For the machine picker, an entered operation code
    ''' that loads yields two options: option 1, selected by default, lists machines compatible with
    ''' that operation, and option 2 lists all machines. With no operation, or one that does not
    ''' load, no option is added. The section picker gets the plain code/label picker.
    ''' </summary>
    Private Sub f_Nouveau_Picker(ByRef sender As Object, ByVal e As System.EventArgs) Handles ctl_Activite.NouveauCodeLibellePicker, ctl_Ressource.NouveauCodeLibellePicker, ctl_GroupeRessource.NouveauCodeLibellePicker
        Dim oGestionActivite As New claAppGestionActivite(_obag, _oPlanning)
        Dim oGestionActiviteRessource As claAppGestionActiviteRessource
        Dim oGestionUniteOeuvre As claAppGestionUniteOeuvre

        'Sélection des machines compatibles pour l'opération selectionnée en premier champs
        If sender Is Me.ctl_Ressource Then
            With CType(sender, VsCodeLibellePicker)
                'Remplace le sélecteur standard par le picker spécifique
                .Picker = New frmPickerRessource(_obag, _oPlanning)
                Me.ctl_Ressource.SupprimmeFiltre(-1)
                Me.ctl_Ressource.SupprimmeOption(-1)
                ' The code is trimmed first, so a code made only of spaces counts as no operation.
                If ctl_Activite.GetCode.Trim.Length > 0 Then
                    If oGestionActivite.Charger(ctl_Activite.GetCode) Then
                        'Affiche la liste filtrée des ressources compatibles
                        Me.ctl_Ressource.Ajoute_Option(1, _obag.Local.GetText(My.Resources.ID_RES, "_#1318", "Les machines compatibles avec l'opération « %1 »", New String() {oGestionActivite.Enregistrement.LIB_ACTIVITE}), True, _
                                                       oGestionActivite.Enregistrement.COD_ACTIVITE, "", "", "")
                        Me.ctl_Ressource.Ajoute_Option(2, _obag.Local.GetText(My.Resources.ID_RES, "_#1319", "Toutes les machines", New String() {}), False, "", "", "", "")
                    End If
                End If
            End With
            'Sélection des opérations compatibles pour la ressource selectionnée en premier champs
        ElseIf sender Is Me.ctl_Activite Then
            oGestionActiviteRessource = New claAppGestionActiviteRessource(_obag, _oPlanning)
            oGestionUniteOeuvre = New claAppGestionUniteOeuvre(_obag, _oPlanning)

            Dim _ListeActiviteCompatible As String = ""
            'Remplace le sélecteur standard par le picker spécifique
            CType(sender, VsCodeLibellePicker).Picker = New frmPickerCodeLib(_obag)
            Me.ctl_Activite.SupprimmeFiltre(-1)
            Me.ctl_Activite.SupprimmeOption(-1)

            ' With no loaded resource on the task, the operation picker gets no options. Option 1,
            ' the default, goes through ACTIVITE_ACTIVITE_RESSOURCE keyed on COD_RESSOURCE and the
            ' task's resource code. Option 2 is added only if the resource's unit of work loads,
            ' and filters on COD_UNITE_OEUVRE with the code passed through SqlTools.PrepareString.
            ' Option 3 lists every operation.
            If _oClasseGestion.Ressource.EstCharger Then
                'Recherche les activités compatibles avec la machine sélectionnée
                oGestionActiviteRessource.RessourcePrincipale = _oClasseGestion.Ressource.Enregistrement.COD_RESSOURCE

                For Each l_CodeActivite As String In oGestionActiviteRessource.ListeActiviteRessource
                    _ListeActiviteCompatible = String.Concat(_ListeActiviteCompatible, _
                                                               "'", l_CodeActivite, "',")
                Next

                If _ListeActiviteCompatible.Trim.Length > 0 Then _ListeActiviteCompatible = _ListeActiviteCompatible.Substring(0, _ListeActiviteCompatible.Length - 1)

                Me.ctl_Activite.Ajoute_Option(1, _obag.Local.GetText(My.Resources.ID_RES, "_#2889", "Les opérations compatibles avec la machine « %1 »", New String() {_oClasseGestion.Ressource.Enregistrement.LIB_RESSOURCE}), _
                                                       True, String.Empty, "ACTIVITE_ACTIVITE_RESSOURCE", "COD_RESSOURCE", _oClasseGestion.Ressource.Enregistrement.COD_RESSOURCE)

                If oGestionUniteOeuvre.Charger(_oClasseGestion.Ressource.Enregistrement.COD_UNITE_OEUVRE) Then
                    Me.ctl_Activite.Ajoute_Option(2, _obag.Local.GetText(My.Resources.ID_RES, "_#2890", "Les opérations compatibles avec l'unité d'œuvre « %1 »", New String() {oGestionUniteOeuvre.Enregistrement.LIB_UNITE_OEUVRE}), False, "COD_UNITE_OEUVRE = " + SqlTools.PrepareString(_oClasseGestion.Ressource.Enregistrement.COD_UNITE_OEUVRE), "", "", "")
                End If
                Me.ctl_Activite.Ajoute_Option(3, _obag.Local.GetText(My.Resources.ID_RES, "_#2891", "Toutes les opérations", New String() {}), False, String.Empty, "", "", "")

            End If
        Else : CType(sender, VsCodeLibellePicker).Picker = New frmPickerCodeLib(_obag)
        End If
    End Sub

    ''' <summary>
    ''' Pre-loads the operation picker at load time with the same three options the picker-creation
    ''' path builds. It does nothing in service mode or when the task has no resource. Unlike the
    ''' picker-creation path, it adds the options without first clearing earlier ones.
    ''' </summary>
    Private Sub Formulaire_Initialise_Controle_Filtres(ByRef p_oDetailTache As claAppGestionTache)
        Dim oGestionActiviteRessource As claAppGestionActiviteRessource
        Dim oGestionUniteOeuvre As claAppGestionUniteOeuvre

        If Not Me._oPlanning.Mode_Service Then
            If p_oDetailTache.Ressource.EstCharger Then
                'Affiche la liste filtrée des opérations compatibles
                oGestionActiviteRessource = New claAppGestionActiviteRessource(_obag, _oPlanning)
                oGestionUniteOeuvre = New claAppGestionUniteOeuvre(_obag, _oPlanning)
                Dim _ListeActiviteCompatible As String = ""
                oGestionActiviteRessource.RessourcePrincipale = p_oDetailTache.Ressource.Enregistrement.COD_RESSOURCE

                For Each l_CodeActivite As String In oGestionActiviteRessource.ListeActiviteRessource

                    _ListeActiviteCompatible = String.Concat(_ListeActiviteCompatible, _
                                                             "'", l_CodeActivite, "',")
                Next

                If _ListeActiviteCompatible.Trim.Length > 0 Then _ListeActiviteCompatible = _ListeActiviteCompatible.Substring(0, _ListeActiviteCompatible.Length - 1)

                Me.ctl_Activite.Ajoute_Option(1, _obag.Local.GetText(My.Resources.ID_RES, "_#2889", "Les opérations compatibles avec la machine « %1 »", New String() {p_oDetailTache.Ressource.Enregistrement.LIB_RESSOURCE}), _
                                               True, String.Empty, "ACTIVITE_ACTIVITE_RESSOURCE", "COD_RESSOURCE", p_oDetailTache.Ressource.Enregistrement.COD_RESSOURCE)

                If oGestionUniteOeuvre.Charger(p_oDetailTache.Ressource.Enregistrement.COD_UNITE_OEUVRE) Then
                    Me.ctl_Activite.Ajoute_Option(2, _obag.Local.GetText(My.Resources.ID_RES, "_#2890", "Les opérations compatibles avec l'unité d'œuvre « %1 »", New String() {oGestionUniteOeuvre.Enregistrement.LIB_UNITE_OEUVRE}), False, "COD_UNITE_OEUVRE = " + SqlTools.PrepareString(p_oDetailTache.Ressource.Enregistrement.COD_UNITE_OEUVRE), "", "", "")
                End If
                Me.ctl_Activite.Ajoute_Option(3, _obag.Local.GetText(My.Resources.ID_RES, "_#2891", "Toutes les opérations", New String() {}), False, String.Empty, "", "", "")
            End If
        End If
    End Sub



#End Region

#Region " Fonctions / Actions - Marqueurs "

    ''' <summary>
    ''' Walks marker numbers 1 to 10 in the planning's marker configuration. Numbers 1 to 5 map to
    ''' the same slot on the horizontal strip, and 6 to 10 to the slot number minus 5 on the
    ''' vertical strip, so marker 8 lands in vertical slot 3. Only a row with a non-blank label sets
    ''' the slot's indexed value to True and gives the label as tooltip; a missing row or a blank
    ''' label leaves the slot as it was.
    ''' </summary>
    Private Sub Formulaire_Initialise_Marqueur()
        Dim I_number As Integer = 0
        Dim obdrDetailMarqueur As dsConfigMarqueur0.CONFIG_MARQUEURRow

        For I_number = 1 To 10

            obdrDetailMarqueur = _oPlanning.dsConfigMarqueur.CONFIG_MARQUEUR.FindByNUM_MARQUEUR(CType(I_number, Short))

            If Not obdrDetailMarqueur Is Nothing Then
                If obdrDetailMarqueur.LABEL_MARQUEUR.Trim.Length > 0 Then
                    If I_number < 6 Then
                        Me.ctl_Marqueurs_H(I_number) = True
                        Me.ctl_Marqueurs_H.SetToolTipMarqueur(I_number, obdrDetailMarqueur.LABEL_MARQUEUR)
                    Else
                        Me.ctl_Marqueurs_V(I_number - 5) = True
                        Me.ctl_Marqueurs_V.SetToolTipMarqueur(I_number - 5, obdrDetailMarqueur.LABEL_MARQUEUR)
                    End If
                End If
            End If
        Next I_number
    End Sub

    Private Sub ctl_Marqueurs_H_ClickMarqueur(ByVal sender As Object, ByVal e As EventClickMarqueurTache) Handles ctl_Marqueurs_H.ClickMarqueur
        RaiseEvent ClickMarqueur(Me, e)
    End Sub

    Private Sub ctl_Marqueurs_V_ClickMarqueur(ByVal sender As Object, ByVal e As EventClickMarqueurTache) Handles ctl_Marqueurs_V.ClickMarqueur
        ' The vertical strip numbers its slots 1 to 5, so 5 is added back to give the task-wide
        ' marker number: slot 2 is raised as marker 7. The horizontal strip needs no shift.
        RaiseEvent ClickMarqueur(Me, New EventClickMarqueurTache(e.Num_Marqueur + 5))
    End Sub

#End Region

    ''' <summary>
    ''' No guard test here, so every change of the box runs Action_Verrouiller, including changes
    ''' made by Charger and Actualise_Affichage.
    ''' </summary>
    Private Sub chk_Verrouille_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Verrouille.CheckedChanged
        Action_Verrouiller()
    End Sub

    ''' <summary>
    ''' Clicking the padlock image toggles the checkbox, which then goes through CheckedChanged and
    ''' Action_Verrouiller like a direct click. A read-only box leaves the click without effect.
    ''' </summary>
    Private Sub pic_Verrou_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Verrou.Click
        If Not chk_Verrouille.ReadOnly Then
            chk_Verrouille.Checked = Not chk_Verrouille.Checked
        End If
    End Sub

    Private Sub chk_Transition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Transition.CheckedChanged
        Me.Action_Transition_Cochee()
    End Sub

    Private Sub chk_APlanifier_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_APlanifier.CheckedChanged
        Action_A_Planifier()
    End Sub

    Private Sub pnl_General_Gauche_Bas_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnl_General_Gauche_Bas.Paint

        Dim lineBoarder As Rectangle
        Dim objGraph As GraphicsPath
        Dim linearBrush As LinearGradientBrush

        lineBoarder = Me.pnl_General_Gauche_Bas.ClientRectangle
        objGraph = New GraphicsPath

        If Not _oPlanning.SysRegistre.Mode_Temps_Transition Then
            Using oBrush As New SolidBrush(Color.White)
                e.Graphics.FillPath(oBrush, objGraph)
            End Using

            objGraph.Dispose()
            objGraph = Nothing

        Else

            objGraph.AddLine(lineBoarder.Left, lineBoarder.Bottom - 8, lineBoarder.Right, lineBoarder.Top)
            objGraph.AddLine(lineBoarder.Right, lineBoarder.Top, lineBoarder.Right, lineBoarder.Bottom - 8)
            objGraph.AddLine(lineBoarder.Right, lineBoarder.Bottom - 8, lineBoarder.Left, lineBoarder.Bottom - 8)

            linearBrush = New Drawing2D.LinearGradientBrush(lineBoarder, Color.White, Color.FromArgb(-5383962), LinearGradientMode.Horizontal)

            e.Graphics.FillPath(linearBrush, objGraph)

            linearBrush.Dispose()
            objGraph.Dispose()
            objGraph = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Fills the invalidated area of the lower-right panel with one colour, since both gradient
    ''' ends are the same colour. Areas taller than 100 pixels are first shrunk by 8 in each
    ''' direction, and beige vertical lines at 0, 250 and 500 pixels are drawn only if the height is
    ''' then at least 100. A 600 by 120 clip becomes 592 by 112 and gets the lines. A 105-high clip
    ''' becomes 97 high and gets none. A 100-high clip keeps its size and gets the lines.
    ''' </summary>
    Private Sub pnl_General_Droite_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnl_General_Droite_Bas.Paint

        Dim lineBoarder As Rectangle
        Dim linearBrush As LinearGradientBrush

        lineBoarder = e.ClipRectangle


        If lineBoarder.Height > 100 Then
            lineBoarder.Height -= 8
            lineBoarder.Width -= 8
        End If


        ' A gradient brush cannot be built on a rectangle with zero width or height, so an empty
        ' area returns before the brush is created.
        If lineBoarder.Width = 0 Then
            Exit Sub
        End If

        If lineBoarder.Height = 0 Then
            Exit Sub
        End If

        linearBrush = New Drawing2D.LinearGradientBrush(lineBoarder, Color.FromArgb(-5383962), Color.FromArgb(-5383962), LinearGradientMode.Horizontal)

        e.Graphics.FillRectangle(linearBrush, lineBoarder)

        linearBrush.Dispose()

        If lineBoarder.Height < 100 Then
            Exit Sub
        End If

        e.Graphics.DrawLine(Pens.Beige, lineBoarder.Left, lineBoarder.Top, lineBoarder.Left, lineBoarder.Bottom)
        e.Graphics.DrawLine(Pens.Beige, lineBoarder.Left + 250, lineBoarder.Top, lineBoarder.Left + 250, lineBoarder.Bottom)
        e.Graphics.DrawLine(Pens.Beige, lineBoarder.Left + 500, lineBoarder.Top, lineBoarder.Left + 500, lineBoarder.Bottom)

    End Sub

#Region " Evènements / Actions sur les contrôles liés - Ressource / Activité "

    ''' <summary>
    ''' Opens the section detail form read-only, as a modal dialog over the parent form, only when a
    ''' section code is set. The form is disposed whether or not it was shown.
    ''' </summary>
    Private Sub ctl_GroupeRessource_Affiche_Code(ByRef sender As Object, ByVal e As eventCodeLibelle) Handles ctl_GroupeRessource.Affiche_Code

        Dim oFormulaire As New frmDetailGroupe_Ressource(Me._obag, Me._oPlanning, Nothing, New claPaletteDP())

        If Me.ctl_GroupeRessource.GetCode().Trim.Length > 0 Then
            oFormulaire.Formulaire_Configurer(eModeSaisie.EnConsultation, Me.ctl_GroupeRessource.GetCode())
            oFormulaire.ShowDialog(Me.ParentForm)
        End If
        oFormulaire.Dispose()
    End Sub

    Private Sub ctl_GroupeRessource_Demande_Filtrage(ByRef sender As Object, ByRef e As eventCodeLibelleFiltrage) Handles ctl_Ressource.Demande_Filtrage

    End Sub

    ''' <summary>
    ''' Same as for sections, for the selected machine.
    ''' </summary>
    Private Sub ctl_Ressource_Affiche_Code(ByRef sender As Object, ByVal e As eventCodeLibelle) Handles ctl_Ressource.Affiche_Code
        Dim oFormulaire As New frmDetailRessource(Me._obag, Me._oPlanning, Nothing, New claPaletteDP())

        If Me.ctl_Ressource.GetCode().Trim.Length > 0 Then
            oFormulaire.Formulaire_Configurer(eModeSaisie.EnConsultation, Me.ctl_Ressource.GetCode())
            oFormulaire.ShowDialog(Me.ParentForm)
        End If
        oFormulaire.Dispose()
    End Sub

    Private Sub ctl_Ressource_Demande_Filtrage(ByRef sender As Object, ByRef e As eventCodeLibelleFiltrage) Handles ctl_Ressource.Demande_Filtrage

    End Sub

    ''' <summary>
    ''' Opens the compatible-machines form for the selected operation, starting from the task's
    ''' planned quantity. The first ACTIVITE_RESSOURCE row of the operation whose resource equals
    ''' the picker's machine code decides which technical-element codes are passed. The
    ''' Element_Technique_1 imposition sends the first element, the Element_Technique_2 imposition
    ''' sends both, for cadence and for setup alike, and other types send none. With no matching
    ''' row, the form gets only the operation and machine codes. With a blank operation nothing is
    ''' shown, but the form is still disposed.
    ''' </summary>
    Private Sub ctl_Activite_Affiche_Code(ByRef sender As Object, ByVal e As eventCodeLibelle) Handles ctl_Activite.Affiche_Code
        Dim frm As New frmMachinesCompatibles(Me._obag, Me._oPlanning)
        Dim drActiviteRessource As dsActiviteRessource0.ACTIVITE_RESSOURCERow

        If Me.ctl_Activite.GetCode.Trim.Length > 0 Then

            frm.Quantite_Reference = _oClasseGestion.Quantite_Prevue

            If Not Me._oClasseGestion.Activite.ActiviteRessource Is Nothing Then
                For Each drActiviteRessource In Me._oClasseGestion.Activite.ActiviteRessource.Enregistrements
                    If drActiviteRessource.COD_RESSOURCE = Me.ctl_Ressource.GetCode Then
                        ' recherche des modes de cadencement / réglage
                        Select Case drActiviteRessource.TYPE_IMPOSITION_CADENCE
                            Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_1 : frm.Code_Element_Technique_Passage_1 = _oClasseGestion.Code_Element_Technique(drActiviteRessource.NUM_ELEMENT_TECHNIQUE_PASSAGE_1)
                            Case claAppGestionActiviteRessource.cntTypeImpositionCadence_Element_Technique_2 : frm.Code_Element_Technique_Passage_1 = _oClasseGestion.Code_Element_Technique(drActiviteRessource.NUM_ELEMENT_TECHNIQUE_PASSAGE_1)
                                frm.Code_Element_Technique_Passage_2 = _oClasseGestion.Code_Element_Technique(drActiviteRessource.NUM_ELEMENT_TECHNIQUE_PASSAGE_2)
                        End Select

                        Select Case drActiviteRessource.TYPE_IMPOSITION_DUREE_REGLAGE
                            Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Elemennt_Technique_1 : frm.Code_Element_Technique_Reglage_1 = _oClasseGestion.Code_Element_Technique(drActiviteRessource.NUM_ELEMENT_TECHNIQUE_REGLAGE_1)
                            Case claAppGestionActiviteRessource.cntTypeImpositionReglage_Elemennt_Technique_2 : frm.Code_Element_Technique_Reglage_1 = _oClasseGestion.Code_Element_Technique(drActiviteRessource.NUM_ELEMENT_TECHNIQUE_REGLAGE_1)
                                frm.Code_Element_Technique_Reglage_2 = _oClasseGestion.Code_Element_Technique(drActiviteRessource.NUM_ELEMENT_TECHNIQUE_REGLAGE_2)
                        End Select

                        Exit For
                    End If
                Next
            End If

            frm.Formulaire_Configurer(Me.ctl_Activite.GetCode, False, Me.ctl_Ressource.GetCode)
            frm.ShowDialog(Me.ParentForm)
        End If

        frm.Dispose()
        frm = Nothing
    End Sub


#End Region

#Region " Autre action sur le contrôle "

    ''' <summary>
    ''' Refreshes the quantity and the progress text from the task; "{0:d}" prints the integer
    ''' unchanged, so 45 shows as "45%". This overload reads DEGRE_AVANCEMENT from the record, while
    ''' Charger and the public overload read Etat_Avancement.
    ''' </summary>
    Private Sub Actualise_Affichage()
        txt_Quantite.Valeur = Me._oClasseGestion.Quantite_Prevue
        lbl_Prct_Avancement.Text = String.Format("{0:d}%", Me._oClasseGestion.Enregistrement.DEGRE_AVANCEMENT)
    End Sub

#End Region

#Region " Fonctions / Actions - Marqueurs "

    ''' <summary>
    ''' Copies each marker's brush from the task's marker collection onto the strips, using the same
    ''' 1–5 and 6–10 split as Formulaire_Initialise_Marqueur, so marker 9 goes to vertical slot 4.
    ''' The restriction flag is passed to GetBrushMarqueur and then used as the inactive-marker
    ''' visibility. It starts True and is not reassigned in this method between markers.
    ''' </summary>
    Private Sub f_Actualise_Marqueurs()
        Dim blnTestRestriction As Boolean = True
        For I_Marq As Short = 1 To 5
            Me.ctl_Marqueurs_H.MarqueurBrush(I_Marq) = Me._oClasseGestion.ColGestionMarqueurs.GetBrushMarqueur(I_Marq, blnTestRestriction)
            Me.ctl_Marqueurs_H.MarqueurInactifVisible(I_Marq) = blnTestRestriction
        Next I_Marq
        For I_Marq As Short = 6 To 10
            Me.ctl_Marqueurs_V.MarqueurBrush(I_Marq - 5) = Me._oClasseGestion.ColGestionMarqueurs.GetBrushMarqueur(I_Marq, blnTestRestriction)
            Me.ctl_Marqueurs_V.MarqueurInactifVisible(I_Marq - 5) = blnTestRestriction
        Next I_Marq

    End Sub

#End Region

    Private Sub pnl_General_Droite_Bas_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnl_General_Droite_Bas.Paint

    End Sub

    ''' <summary>
    ''' Reports the to-plan state when the checkbox raises its Load event, so the host gets the
    ''' initial state without a user click.
    ''' </summary>
    Private Sub chk_APlanifier_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_APlanifier.Load
        RaiseEvent Change_Planifier(Me, Me.chk_APlanifier.Checked)
    End Sub

    ''' <summary>
    ''' Ends a drag on the progress header. It is ignored while the guard is set or when no press
    ''' started on the bar; otherwise the final percent is written to the task and the drag is
    ''' disarmed.
    ''' </summary>
    Private Sub prg_Entete_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles prg_Entete.MouseUp
        Dim ptLoc As Point = e.Location
        Dim l_valeur As Integer


        If Me._blnActionEnCours Or Not Me._blnPrgDown Then
            Exit Sub
        End If

        ' The X position is turned into a percent of the bar width: X = 90 on the 180-pixel bar
        ' gives 50. It is held within 0 to 100, so a drag to X = 198 gives 100 and a drag left of
        ' the bar gives 0. CInt rounds halves to even.
        l_valeur = Math.Max(0, Math.Min(100, CInt(ptLoc.X / Me.prg_Entete.Width * 100)))

        _oClasseGestion.Etat_Avancement = CShort(l_valeur)
        Me._blnPrgDown = False
    End Sub

    ''' <summary>
    ''' Arms the drag only outside programmatic updates; the press position itself is not used.
    ''' </summary>
    Private Sub prg_Entete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles prg_Entete.MouseDown
        Dim ptLoc As Point = e.Location

        If Me._blnActionEnCours Then
            Exit Sub
        End If

        Me._blnPrgDown = True
    End Sub

    ''' <summary>
    ''' While the drag is armed and the left button is held, each move writes the percent under the
    ''' pointer into the task, so the progress follows the mouse. On a 200-pixel bar, X = 50 gives
    ''' 25 and X = -10 gives 0.
    ''' </summary>
    Private Sub prg_Entete_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles prg_Entete.MouseMove
        Dim l_valeur As Integer

        If Me._blnActionEnCours Or Not Me._blnPrgDown Then
            Exit Sub
        End If

        If e.Button = Windows.Forms.MouseButtons.Left Then
            l_valeur = Math.Max(0, Math.Min(100, CInt(e.Location.X / Me.prg_Entete.Width * 100)))

            _oClasseGestion.Etat_Avancement = CShort(l_valeur)
        End If
    End Sub

    ''' <summary>
    ''' The guard is held while the task takes the new quantity, so the handlers here that test it
    ''' ignore control changes caused by that write. ValidatingValue has already screened the value.
    ''' </summary>
    Private Sub txt_Quantite_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Quantite.Validated

        If Not Me._blnActionEnCours Then
            If Not Me._oClasseGestion Is Nothing Then
                Me._blnActionEnCours = True
                Me._oClasseGestion.Quantite_Prevue = CInt(Me.txt_Quantite.Valeur)
                Me._blnActionEnCours = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs before the quantity is committed. An unchanged value passes silently, as does one at or
    ''' above the quantity already produced. A lower value asks for confirmation, and answering No
    ''' cancels, which keeps focus in the box and stops Validated from writing the value. With 120
    ''' produced, entering 100 asks and entering 150 passes.
    ''' </summary>
    Private Sub txt_Quantite_Validating(ByVal sender As Object, ByVal e As CalreVo.Controls.VSCancelEventArgs) Handles txt_Quantite.ValidatingValue

        If Not Me._blnActionEnCours Then
            If Not Me._oClasseGestion Is Nothing Then

                If Integer.Parse(CType(e.Value, String)) = Me._oClasseGestion.Quantite_Prevue Then
                    Exit Sub
                ElseIf Integer.Parse(CType(e.Value, String)) < Me._oClasseGestion.Quantite_Realisee Then
                    If MessageBox.Show(Me._obag.Local.GetText(My.Resources.ID_RES, "_#1320", "La quantité réalisée (%1) est plus grande que la quantité engagée prévue (%2) que vous désirez saisir.%/Désirez vous poursuivre ?", New String() {CStr(Me._oClasseGestion.Quantite_Realisee), CStr(e.Value)}), Me._obag.Local.GetText(My.Resources.ID_RES, "_#1321", "Demande de confirmation", New String() {}), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        e.Cancel = True
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Switches the setup duration between imposed and computed. Clearing the box asks the task for
    ''' its computed value in minutes. If that value differs from the one shown, the user is asked
    ''' whether to replace the imposed duration, with both shown as time spans. Answering No
    ''' re-checks the box; the handler's own re-entry then finds the guard set and returns, and the
    ''' task is left unchanged. Checking the box only flags the duration as imposed, and the value
    ''' typed afterwards is written by Validated. Shown 90 with 75 computed: Yes writes 75 and
    ''' clears the imposition.
    ''' </summary>
    Private Sub tps_Reglage_CheckChange(ByRef sender As Object, ByVal e As System.EventArgs) Handles tps_Reglage.CheckChange
        Dim TS_time As TimeSpan
        Dim TS_timeImpose As TimeSpan

        If Not Me._blnActionEnCours Then
            If Not Me._oClasseGestion Is Nothing Then

                Me._blnActionEnCours = True

                If Not Me.tps_Reglage.CheckState Then ' le réglage est désormais cadencé

                    Dim int_Tot As Integer = Me._oClasseGestion.Calcul_Temps_Reglage_Automatique

                    TS_time = TimeSpan.FromMinutes(CDbl(int_Tot))
                    TS_timeImpose = TimeSpan.FromMinutes(CDbl(Me.tps_Reglage.Valeur))

                    If int_Tot <> Me.tps_Reglage.Valeur Then

                        If MessageBox.Show(Me._obag.Local.GetText(My.Resources.ID_RES, "_#1322", "Voulez-vous supprimer cette durée de réglage imposée (%1 h),%/pour la remplacer par la durée de réglage calculée automatiquement (%2 h) ? ", New String() {DateTimeTools.TimeSpanToString(TS_timeImpose), DateTimeTools.TimeSpanToString(TS_time)}), "DirectPlanning 2", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            Me.tps_Reglage.CheckState = True
                            Me._blnActionEnCours = False
                            Exit Sub
                        End If
                    End If

                    ' The computed value is written before the imposition flag is cleared; the
                    ' duration box itself is not refreshed here.
                    Me._oClasseGestion.Duree_Reglage_Prevue = int_Tot
                    Me._oClasseGestion.Imposer_Duree_Reglage_Prevue = False
                Else ' le réglage est devenu saisissable
                    Me._oClasseGestion.Imposer_Duree_Reglage_Prevue = Me.tps_Reglage.CheckState
                End If
                Me._blnActionEnCours = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits a typed setup duration to the task, converted with CInt, unless the change came from
    ''' the control's own refresh.
    ''' </summary>
    Private Sub tps_Reglage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tps_Reglage.Validated
        If Not Me._blnActionEnCours Then
            If Not Me._oClasseGestion Is Nothing Then
                Me._oClasseGestion.Duree_Reglage_Prevue = CInt(Me.tps_Reglage.Valeur)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the setup duration, applied to the passage duration.
    ''' </summary>
    Private Sub tps_Passage_CheckChange(ByRef sender As Object, ByVal e As System.EventArgs) Handles tps_Passage.CheckChange
        Dim TS_time As TimeSpan
        Dim TS_timeImpose As TimeSpan


        If Not Me._blnActionEnCours Then
            If Not Me._oClasseGestion Is Nothing Then

                Me._blnActionEnCours = True

                If Not Me.tps_Passage.CheckState Then 'le passage est désormais cadencé

                    Dim int_Tot As Integer = Me._oClasseGestion.Calcul_Temps_Passage_Automatique

                    TS_time = TimeSpan.FromMinutes(CDbl(int_Tot))
                    TS_timeImpose = TimeSpan.FromMinutes(CDbl(Me.tps_Passage.Valeur))

                    If int_Tot <> Me.tps_Passage.Valeur Then
                        If MessageBox.Show(Me._obag.Local.GetText(My.Resources.ID_RES, "_#1323", "Voulez-vous supprimer cette durée de passage imposée (%1 h) pour la remplacer par la durée de passage calculée automatiquement (%2 h) ? ", New String() {DateTimeTools.TimeSpanToString(TS_timeImpose), DateTimeTools.TimeSpanToString(TS_time)}), "DirectPlanning 2", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                            Me.tps_Passage.CheckState = True
                            Me._blnActionEnCours = False
                            Exit Sub
                        End If
                    End If

                    ' Here the imposition is cleared first and the duration is then read back from
                    ' the task into the box, rather than the computed total being written directly
                    ' as the setup handler does.
                    Me._oClasseGestion.Imposer_Duree_Passage_Prevue = False
                    Me.tps_Passage.Valeur = Me._oClasseGestion.Duree_Passage_Prevue
                Else ' le passage est devenu saisissable
                    Me._oClasseGestion.Imposer_Duree_Passage_Prevue = Me.tps_Passage.CheckState
                End If
                Me._blnActionEnCours = False
            End If
        End If
    End Sub

    Private Sub tps_Passage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tps_Passage.KeyDown

    End Sub

    ''' <summary>
    ''' Commits a typed passage duration to the task, converted with CInt, unless the guard is set.
    ''' </summary>
    Private Sub tps_Passage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tps_Passage.Validated
        If Not Me._blnActionEnCours Then
            If Not Me._oClasseGestion Is Nothing Then
                Me._oClasseGestion.Duree_Passage_Prevue = CInt(Me.tps_Passage.Valeur)
            End If
        End If
    End Sub

    ''' <summary>
    ''' This date field maps to Date_Debut_Tache, while dte_Debut_Tache shows Date_Debut_Transition,
    ''' the same mapping Charger and Actualise_Affichage use.
    ''' </summary>
    Private Sub dte_Debut_Reglage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dte_Debut_Reglage.Validated
        If Not Me._blnActionEnCours Then
            If Not Me._oClasseGestion Is Nothing Then
                Me._oClasseGestion.Date_Debut_Tache = Me.dte_Debut_Reglage.BoxDate
            End If
        End If
    End Sub

    Private Sub dte_Fin_Tache_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dte_Fin_Tache.Validated
        If Not Me._blnActionEnCours Then
            If Not Me._oClasseGestion Is Nothing Then
                Me._oClasseGestion.Date_Fin_Tache = Me.dte_Fin_Tache.BoxDate
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the setup and passage check handlers, this one has no guard or null test. The
    ''' CheckState values set by Charger and Control_Agencer therefore also reach the task, writing
    ''' back the value just read from it.
    ''' </summary>
    Private Sub tps_Transistion_CheckChange(ByRef sender As Object, ByVal e As System.EventArgs) Handles tps_Transistion.CheckChange
        _oClasseGestion.Imposer_Duree_Transition = Me.tps_Transistion.CheckState
    End Sub

    Private Sub tps_Transistion_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles tps_Transistion.Validated
        If Not Me._blnActionEnCours Then
            If Not Me._oClasseGestion Is Nothing Then
                Me._oClasseGestion.Duree_Transition = CInt(Me.tps_Transistion.Valeur)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reports focus on the name box as focus on this control, so a host listening to the control's
    ''' GotFocus sees it. Enter and GotFocus both forward, so one focus entry can raise it twice.
    ''' </summary>
    Private Sub txt_NomTache_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_NomTache.Enter
        Me.OnGotFocus(e)
    End Sub

    Private Sub txt_NomTache_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_NomTache.GotFocus
        Me.OnGotFocus(e)
    End Sub

    ''' <summary>
    ''' No guard test: every validation writes the box text as the task label.
    ''' </summary>
    Private Sub txt_NomTache_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NomTache.Validated
        _oClasseGestion.Libelle = Me.txt_NomTache.BoxText
    End Sub

#End Region

#Region " Implémentations / IDetailTacheBase "

#Region " Evènements à déclarer pour l'implémentation / IDetailTacheBase "

#End Region

    ''' <summary>
    ''' Binds a task and fills every field from it, with the guard set for the whole load so that
    ''' handlers testing it ignore the values being set; it always returns True. The activity code
    ''' is first set from Code_Activite, then replaced by the loaded activity's code or blanked. The
    ''' quantity box is hidden when there is no resource or the resource has no unit of work;
    ''' otherwise it is labelled with that unit. Picker sources are attached after the values, and
    ''' marker enablement and the operation filter options are built last.
    ''' </summary>
    Public Function Charger(ByRef p_oPlanning As AppLayer.ClaAppPlanning, ByVal p_oDetail As claAppGestionTache) As Boolean Implements IDetailTacheBase.Charger
        Charger = True
        Me._oPlanning = p_oPlanning
        Me._oClasseGestion = p_oDetail
        _blnActionEnCours = True

        With p_oDetail
            'Charge le code activité afin d'afficher le conteneur corrrect
            Me.ctl_Activite.SetCode(.Code_Activite)
            If .GroupeRessource.EstCharger Then
                Me.ctl_GroupeRessource.SetCode(.GroupeRessource.Enregistrement.COD_GROUPE_RESSOURCE)
                Me.ctl_GroupeRessource.SetLibelle(.GroupeRessource.Enregistrement.LIB_GROUPE_RESSOURCE)
            Else
                Me.ctl_GroupeRessource.SetCode(String.Empty)
                Me.ctl_GroupeRessource.SetLibelle(String.Empty)
            End If

            If .Ressource.EstCharger Then
                Me.ctl_Ressource.SetCode(.Ressource.Enregistrement.COD_RESSOURCE)
                Me.ctl_Ressource.SetLibelle(.Ressource.Enregistrement.LIB_RESSOURCE)

                If .Ressource.Enregistrement.COD_UNITE_OEUVRE.Trim.Length = 0 Then
                    Me.txt_Quantite.Visible = False
                Else
                    Me.txt_Quantite.Visible = True
                    Me.txt_Quantite.LabelUnite = .Ressource.Enregistrement.UNITE_OEUVRERow.LIB_UNITE_OEUVRE
                End If
            Else
                Me.ctl_Ressource.SetCode(String.Empty)
                Me.ctl_Ressource.SetLibelle(String.Empty)
                Me.txt_Quantite.Visible = False
            End If
            If .Activite.EstCharger Then
                Me.ctl_Activite.SetCode(.Activite.Enregistrement.COD_ACTIVITE)
                Me.ctl_Activite.SetLibelle(.Activite.Enregistrement.LIB_ACTIVITE)
            Else
                Me.ctl_Activite.SetCode(String.Empty)
                Me.ctl_Activite.SetLibelle(String.Empty)
            End If
            txt_NomTache.BoxText = .Enregistrement.LIB_TACHE

            ' In service mode the section and machine captions come from registry values and the
            ' operation caption is blanked. A later Localiser call would overwrite them with the
            ' standard captions.
            If p_oPlanning.Mode_Service Then
                ctl_GroupeRessource.Label_Texte = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eChapitreParametres, eSousChapitreSysRegistre_General.ePlanOrdonnancementSequenceur, eCleSysRegistre_Ressource.eCodeLabelRessource1), String)
                ctl_Ressource.Label_Texte = CType(p_oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.eChapitreParametres, eSousChapitreSysRegistre_General.ePlanOrdonnancementSequenceur, eCleSysRegistre_Ressource.eCodeLabelRessource4), String)
                ctl_Activite.Label_Texte = ""

            End If

            f_Actualise_Marqueurs()


            Me.txt_Quantite.Valeur = .Quantite_Prevue

            prg_Entete.Valeur_Minimum = 0
            prg_Entete.Valeur_Maximum = 100
            prg_Entete.Etat_Avancement = .Etat_Avancement
            lbl_Prct_Avancement.Text = String.Format("{0:d}%", .Etat_Avancement)


            ' The to-plan and lock boxes have handlers without a guard test. When a value set here
            ' differs from the box's current one, Action_A_Planifier or Action_Verrouiller runs.
            ' Action_Verrouiller also raises Change_Verrou and clears the guard before the
            ' remaining fields are loaded.
            chk_APlanifier.Checked = .Enregistrement.FLAG_TACHE_A_PLANIFIER

            chk_Verrouille.Checked = .Enregistrement.FLAG_TACHE_VERROUILLEE
            If chk_Verrouille.Checked Then
                pic_Verrou.Image = My.Resources.Images.cadenas_ferme24
            Else
                pic_Verrou.Image = My.Resources.Images.cadenas_ouvert24
            End If
            tps_Transistion.CheckState = .Imposer_Duree_Transition
            tps_Transistion.Valeur = .Duree_Transition
            dte_Debut_Tache.BoxDate = .Date_Debut_Transition
            dte_Debut_Reglage.BoxDate = .Date_Debut_Tache
            dte_Fin_Tache.BoxDate = .Date_Fin_Tache
            dte_Debut_Plus_Tot.BoxDate = .Date_Debut_Plus_Tot
            dte_Fin_Plus_Tard.BoxDate = .Date_Fin_Plus_Tard
            prg_Entete.Etat_Avancement = .Etat_Avancement
            tps_Reglage.Valeur = .Duree_Reglage_Prevue
            tps_Reglage_Actualise.Valeur = .Duree_Reglage_Prevue
            dte_Debut_Reglage.BoxDate = .Date_Debut_Tache
            tps_Passage.Valeur = .Duree_Passage_Prevue
            tps_Passage_Actualise.Valeur = .Duree_Passage_Planifie
            tps_Total.Valeur = .Duree_Total_Prevue
            tps_Total_Actualise.Valeur = .Duree_Total_Planifie
        End With

        Me.ctl_GroupeRessource.Source = Me._oPlanning.dsGroupeRessource
        Me.ctl_Ressource.Source = Me._oPlanning.dsRessource
        Me.ctl_Activite.Source = Me._oPlanning.dsActivite

        Me.Formulaire_Initialise_Marqueur()
        Me.Formulaire_Initialise_Controle_Filtres(p_oDetail)

        Me._blnActionEnCours = False
    End Function

    ''' <summary>
    ''' Sets translated picker titles and field captions; the French text after each key is passed
    ''' as the default text.
    ''' </summary>
    Public Sub Localiser(ByRef p_oBag As claBag) Implements IDetailTacheBase.Localiser

        Me.ctl_GroupeRessource.TitrePicker = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1324", "Liste de sélection des sections", New String() {})
        Me.ctl_Ressource.TitrePicker = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1325", "Liste de sélection des machines", New String() {})
        Me.ctl_Activite.TitrePicker = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1326", "Liste de sélection des opérations", New String() {})

        Me.ctl_GroupeRessource.Label_Texte = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0196", "Section", New String() {})
        Me.ctl_Ressource.Label_Texte = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1327", "Machine", New String() {})
        Me.ctl_Activite.Label_Texte = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1328", "Opération", New String() {})

        Me.txt_NomTache.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1329", "Descriptif de la tâche ", New String() {})
        Me.txt_Quantite.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1330", "Quantité engagée prévue", New String() {})
        lbl_Avancement.Text = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0386", "Avancement :", New String() {})
        chk_APlanifier.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1331", "Tâche à planifier", New String() {})
        chk_Verrouille.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1332", "Tâche verrouillée", New String() {})

        Me.lbl_Transition.Text = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1333", "Transition", New String() {})
        tps_Transistion.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0650", "Durée", New String() {})
        dte_Debut_Tache.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0644", "Début", New String() {})

        Me.lbl_debut.Text = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0644", "Début", New String() {})
        dte_Debut_Reglage.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0644", "Début", New String() {})

        Me.dte_Debut_Plus_Tot.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1334", "Au plus tôt", New String() {})

        Me.lbl_duree.Text = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0650", "Durée", New String() {})
        Me.lbl_prevue.Text = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1316", "Prévue", New String() {})
        Me.lbl_actualisee.Text = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1317", "Actualisée", New String() {})

        Me.tps_Reglage.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1313", "Réglage", New String() {})
        tps_Passage.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1314", "Passage", New String() {})
        Me.tps_Total.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1315", "Total", New String() {})

        dte_Fin_Tache.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0645", "Fin", New String() {})
        dte_Fin_Plus_Tard.LabelText = p_oBag.Local.GetText(My.Resources.ID_RES, "_#1335", "Au plus tard", New String() {})
        lbl_fin.Text = p_oBag.Local.GetText(My.Resources.ID_RES, "_#0645", "Fin", New String() {})

    End Sub

    ''' <summary>
    ''' Edits are written to the task as each field validates, so nothing is left to save and this
    ''' always reports success.
    ''' </summary>
    Public Function Sauvegarder(ByRef p_oPlanning As AppLayer.ClaAppPlanning, ByVal p_oDetail As claAppGestionTache) As Boolean Implements IDetailTacheBase.Sauvegarder
        Return True
    End Function

    ''' <summary>
    ''' Only the vertical marker strip's background is set, to the same fixed colour the side panels
    ''' use for their gradients.
    ''' </summary>
    Private Sub Raz_Controle() Implements IDetailTacheBase.Raz_Controle

        'Initialisation des couleurs des contrôles de saisie
        Me.ctl_Marqueurs_V.BackColor = Color.FromArgb(-5383962)

    End Sub

    ''' <summary>
    ''' Applies read-only states from the lock flag and the planning's input mode. l_blnReadOnly is
    ''' True whenever the mode is not consultation; in consultation it is the negation of the user's
    ''' restricted-access test. Operation, machine and quantity are read-only when locked or in
    ''' consultation, and the section picker always is.
    ''' </summary>
    Public Sub Verrouiller(ByVal p_blnVerrou As Boolean) Implements IDetailTacheBase.Verrouiller

        Dim l_blnReadOnly As Boolean

        If Me._oPlanning.ModeSaisie = eModeSaisie.EnConsultation Then
            l_blnReadOnly = Not Me._oPlanning.Utilisateur_Courant.Test_Acces_Restreint
        Else
            l_blnReadOnly = True
        End If

        'Evite la réouverture du picker à chaque double-clique
        Me.ctl_Activite.ReadOnly = p_blnVerrou OrElse Me._oPlanning.ModeSaisie = eModeSaisie.EnConsultation
        Me.ctl_Ressource.ReadOnly = (p_blnVerrou OrElse Me._oPlanning.ModeSaisie = eModeSaisie.EnConsultation)
        Me.ctl_GroupeRessource.ReadOnly = True

        Me.txt_Quantite.ReadOnly = p_blnVerrou OrElse Me._oPlanning.ModeSaisie = eModeSaisie.EnConsultation

        Me.ctl_Marqueurs_H.ReadOnly = l_blnReadOnly
        Me.ctl_Marqueurs_V.ReadOnly = l_blnReadOnly

        Me.chk_Transition.ReadOnly = Me._oPlanning.ModeSaisie = eModeSaisie.EnConsultation
        Me.tps_Transistion.ReadOnly = p_blnVerrou

        ' In consultation the flags, the dates and the transition are frozen, while markers, the
        ' progress bar and the name follow l_blnReadOnly. Outside consultation l_blnReadOnly is
        ' True, so markers are read-only and to-plan is editable. The lock box is read-only only
        ' for a new task, the setup and end dates follow the lock flag, and the transition start
        ' stays read-only.
        If Me._oPlanning.ModeSaisie = eModeSaisie.EnConsultation Then

            Me.chk_APlanifier.ReadOnly = True
            Me.chk_Verrouille.ReadOnly = True
            Me.dte_Debut_Tache.ReadOnly = True
            Me.dte_Debut_Reglage.ReadOnly = True
            Me.dte_Fin_Tache.ReadOnly = True
            Me.prg_Entete.Enabled = Not l_blnReadOnly
            Me.txt_NomTache.ReadOnly = l_blnReadOnly
            Me.tps_Transistion.ReadOnly = True

        Else : Me.chk_APlanifier.ReadOnly = Not l_blnReadOnly
            Me.chk_Verrouille.ReadOnly = Me._oClasseGestion.EstNouveau OrElse l_blnReadOnly = False
            Me.dte_Debut_Tache.ReadOnly = True
            Me.dte_Debut_Reglage.ReadOnly = p_blnVerrou
            Me.dte_Fin_Tache.ReadOnly = p_blnVerrou
            Me.prg_Entete.Enabled = True
            Me.txt_NomTache.ReadOnly = False
            Me.tps_Transistion.ReadOnly = p_blnVerrou

        End If

        ' In consultation or when locked, the setup and passage durations are frozen and their
        ' imposition box mirrors the task. Otherwise they are editable, and each imposition
        ' checkbox is shown only when the task allows imposing that duration.
        If Me._oPlanning.ModeSaisie = eModeSaisie.EnConsultation Then
            Me.tps_Reglage.CheckState = Me._oClasseGestion.Imposer_Duree_Reglage_Prevue
            Me.tps_Passage.CheckState = Me._oClasseGestion.Imposer_Duree_Passage_Prevue

            Me.tps_Passage.ReadOnly = True
            Me.tps_Reglage.ReadOnly = True
        ElseIf p_blnVerrou Then ' on verrouille le temps de reglage
            Me.tps_Passage.ReadOnly = True
            Me.tps_Reglage.ReadOnly = True
            Me.tps_Reglage.CheckState = Me._oClasseGestion.Imposer_Duree_Reglage_Prevue
            Me.tps_Passage.CheckState = Me._oClasseGestion.Imposer_Duree_Passage_Prevue
        Else
            ' toujours actif possibilité d'imposer/d'enlever l'imposition empêché par la propriété CheckBoxVisible
            Me.tps_Reglage.CheckBoxVisible = Me._oClasseGestion.Active_Impose_Duree_Reglage_Prevue

            Me.tps_Reglage.CheckState = Me._oClasseGestion.Imposer_Duree_Reglage_Prevue

            Me.tps_Reglage.ReadOnly = False
            If Me._oPlanning.ModeSaisie = eModeSaisie.EnConsultation Then
                Me.tps_Reglage.ReadOnly = True
            End If

            ' toujours actif possibilité d'imposer/d'enlever l'imposition empêché par la propriété CheckBoxVisible
            Me.tps_Passage.CheckBoxVisible = Me._oClasseGestion.Active_Impose_Duree_Passage_Prevue

            Me.tps_Passage.CheckState = Me._oClasseGestion.Imposer_Duree_Passage_Prevue
            Me.tps_Passage.ReadOnly = False
            If Me._oPlanning.ModeSaisie = eModeSaisie.EnConsultation Then
                Me.tps_Passage.ReadOnly = True
            End If
        End If
    End Sub

#End Region

#Region " Autre action sur le contrôle "

    ''' <summary>
    ''' Derives visibility, captions and locking from the task's passage mode, the transition
    ''' settings and the lock flag. The guard is set on entry and cleared at the end only when a
    ''' task is bound. Single or multiple passages hide the quantity and the operation. Unit of work
    ''' shows the quantity, and shows the operation only if the activity table has rows. Variable
    ''' quantity shows the operation with a red "incompatible" caption, and set shows it normally.
    ''' </summary>
    Public Sub Control_Agencer() Implements IDetailTacheBase.Control_Agencer

        'Mode de cadencement (forcé / selection / automatique)

        Me._blnActionEnCours = True

        If Not Me._oClasseGestion Is Nothing Then

            Select Case Me._oClasseGestion.Mode
                Case eTachePassageMode.Passage_Unique, eTachePassageMode.Passages_Multiple
                    Me.txt_Quantite.Visible = False
                    Me.ctl_Activite.Visible = False
                    Me.ctl_Activite.ForeColor = SystemColors.ControlText
                Case eTachePassageMode.Unite_Oeuvre
                    Me.txt_Quantite.Visible = True
                    Me.ctl_Activite.Label_Texte = _obag.Local.GetText(My.Resources.ID_RES, "_#1328", "Opération", New String() {})
                    Me.ctl_Activite.ForeColor = SystemColors.ControlText
                    If Me._oPlanning.dsActivite.ACTIVITE.CurrentRowsCount = 0 Then
                        Me.ctl_Activite.Visible = False
                    Else
                        Me.ctl_Activite.Visible = True
                    End If

                Case eTachePassageMode.Unite_Oeuvre_Quantite_Variable
                    Me.txt_Quantite.Visible = True
                    Me.ctl_Activite.Visible = True
                    Me.ctl_Activite.Label_Texte = _obag.Local.GetText(My.Resources.ID_RES, "_#1336", "Opération incompatible", New String() {})
                    Me.ctl_Activite.ForeColor = Color.Red

                Case eTachePassageMode.Unite_Oeuvre_Set
                    Me.txt_Quantite.Visible = True
                    Me.ctl_Activite.Visible = True
                    Me.ctl_Activite.Label_Texte = _obag.Local.GetText(My.Resources.ID_RES, "_#1328", "Opération", New String() {})
                    Me.ctl_Activite.ForeColor = SystemColors.ControlText
            End Select


            ' The actualised columns and the planned total are display-only, so they get no
            ' imposition checkbox and cannot be typed into.
            Me.tps_Total.CheckBoxVisible = False
            Me.tps_Total.ReadOnly = True

            Me.tps_Passage_Actualise.CheckBoxVisible = False
            Me.tps_Passage_Actualise.ReadOnly = True

            Me.tps_Reglage_Actualise.CheckBoxVisible = False
            Me.tps_Reglage_Actualise.ReadOnly = True

            Me.tps_Total_Actualise.CheckBoxVisible = False
            Me.tps_Total_Actualise.ReadOnly = True

            tps_Transistion.CheckState = Me._oClasseGestion.Imposer_Duree_Transition

            ' With transition times enabled, a transition that has a duration or is imposed forces
            ' the block open and disables the box, so 30 minutes keeps it open. With 0 minutes and
            ' no imposition, the user may open it. With transition times disabled, the whole
            ' transition area is hidden. Setting chk_Transition also runs
            ' Action_Transition_Cochee, which applies the same widths.
            If _oPlanning.SysRegistre.Mode_Temps_Transition Then

                Me.pnl_General_Gauche_Haut.Visible = True

                If tps_Transistion.Valeur > 0 Or Me._oClasseGestion.Imposer_Duree_Transition Then
                    Me.chk_Transition.Checked = True
                    Me.chk_Transition.Enabled = False
                    pnl_General_Gauche.Width = 222
                    Me.pnl_General_Gauche_Bas.Visible = True
                Else
                    Me.chk_Transition.Checked = False
                    Me.chk_Transition.Enabled = True
                    pnl_General_Gauche.Width = 111
                    Me.pnl_General_Gauche_Bas.Visible = False
                End If
            Else
                Me.pnl_General_Gauche_Haut.Visible = False
                Me.pnl_General_Gauche_Bas.Visible = False
                pnl_General_Gauche.Width = 111
            End If

            ' Ends by running Verrouiller with the task's lock flag, so the read-only states match
            ' the padlock image shown.
            If Me._oClasseGestion.Verrouiller Then
                Me.pic_Verrou.Image = My.Resources.Images.cadenas_ferme24
                Me.Verrouiller(True)
            Else
                Me.pic_Verrou.Image = My.Resources.Images.cadenas_ouvert24
                Me.Verrouiller(False)
            End If

            Me._blnActionEnCours = False
        End If

    End Sub

    ''' <summary>
    ''' Refreshes only the field groups whose bits are set in eType, each tested with And. The guard
    ''' is set throughout, so the refreshed values are not written back to the task.
    ''' </summary>
    Public Sub Actualise_Affichage(ByVal eType As eTypeActualisation) Implements IDetailTacheBase.Actualise_Affichage

        Me._blnActionEnCours = True

        If Not Me._oClasseGestion Is Nothing Then


            If CType(eType, Short) And eTypeActualisation.eTypeActu_Quantite Then
                Me.txt_Quantite.Text = CStr(Me._oClasseGestion.Quantite_Prevue)
                Me.tps_Reglage.Valeur = Me._oClasseGestion.Duree_Reglage_Prevue
                Me.tps_Passage.Valeur = Me._oClasseGestion.Duree_Passage_Prevue
                Me.tps_Total.Valeur = Me._oClasseGestion.Duree_Total_Prevue
                Me.tps_Transistion.Valeur = Me._oClasseGestion.Duree_Transition
            End If

            If CType(eType, Short) And eTypeActualisation.eTypeActu_Avancement Then
                lbl_Prct_Avancement.Text = String.Format("{0:d}%", Me._oClasseGestion.Etat_Avancement)
                prg_Entete.Etat_Avancement = Me._oClasseGestion.Etat_Avancement
            End If

            If CType(eType, Short) And eTypeActualisation.eTypeActu_Temps_Passage Then
                Me.tps_Passage_Actualise.Valeur = Me._oClasseGestion.Duree_Passage_Planifie
                Me.tps_Reglage_Actualise.Valeur = Me._oClasseGestion.Duree_Reglage_Planifie
                Me.tps_Total_Actualise.Valeur = Me._oClasseGestion.Duree_Total_Planifie

                ' ne rendre visible les données actualisées que si elles sont différentes des données prévues
                If Me.tps_Passage_Actualise.Valeur = Me._oClasseGestion.Duree_Passage_Prevue AndAlso _
                   Me.tps_Reglage_Actualise.Valeur = Me._oClasseGestion.Duree_Reglage_Prevue AndAlso _
                   Me.tps_Total_Actualise.Valeur = Me._oClasseGestion.Duree_Total_Prevue Then

                    Me.lbl_actualisee.Visible = False

                    Me.tps_Passage_Actualise.Visible = False
                    Me.tps_Reglage_Actualise.Visible = False
                    Me.tps_Total_Actualise.Visible = False
                Else
                    Me.lbl_actualisee.Visible = True

                    Me.tps_Passage_Actualise.Visible = True
                    Me.tps_Reglage_Actualise.Visible = True
                    Me.tps_Total_Actualise.Visible = True
                End If
            End If


            'Actualisation des dates (transition / reglage / production / totaux)
            If eType And eTypeActualisation.eTypeActu_Date Then
                ' The first date box shows the transition start and the second the task start, as
                ' in Charger.
                Me.dte_Debut_Tache.BoxDate = Me._oClasseGestion.Date_Debut_Transition
                Me.dte_Debut_Reglage.BoxDate = Me._oClasseGestion.Date_Debut_Tache
                Me.dte_Fin_Tache.BoxDate = Me._oClasseGestion.Date_Fin_Tache

                Me.dte_Debut_Plus_Tot.BoxDate = Me._oClasseGestion.Date_Debut_Plus_Tot
                Me.dte_Fin_Plus_Tard.BoxDate = Me._oClasseGestion.Date_Fin_Plus_Tard
            End If

            ' The marker strips are refreshed when bit 64 of eType is set.
            If CType(eType, Short) And 64 Then
                f_Actualise_Marqueurs()
            End If

            'Actualisation des informations de base 'Affectation / A Planifier / verrouillée
            If CType(eType, Short) And eTypeActualisation.eTypeActu_GenerationInit + eTypeActualisation.eTypeActu_Activite + _
                                       eTypeActualisation.eTypeActu_Affectation + eTypeActualisation.eTypeActu_ChargerTout + _
                                       eTypeActualisation.eTypeActu_Ressource Then


                Me.txt_NomTache.BoxText = Me._oClasseGestion.Libelle

                Me.chk_APlanifier.Checked = Me._oClasseGestion.A_Planifier
                Me.chk_Verrouille.Checked = Me._oClasseGestion.Verrouiller

                If Me._oClasseGestion.GroupeRessource.EstCharger Then
                    Me.ctl_GroupeRessource.SetCode(_oClasseGestion.GroupeRessource.Enregistrement.COD_GROUPE_RESSOURCE)
                    Me.ctl_GroupeRessource.SetLibelle(Me._oClasseGestion.GroupeRessource.Enregistrement.LIB_GROUPE_RESSOURCE)
                Else
                    Me.ctl_GroupeRessource.SetCode(String.Empty)
                    Me.ctl_GroupeRessource.SetLibelle(String.Empty)
                End If

                If Me._oClasseGestion.Ressource.EstCharger Then
                    Me.ctl_Ressource.SetCode(Me._oClasseGestion.Ressource.Enregistrement.COD_RESSOURCE)
                    Me.ctl_Ressource.SetLibelle(Me._oClasseGestion.Ressource.Enregistrement.LIB_RESSOURCE)
                    ' The unit label is cleared when the resource has no unit of work; unlike
                    ' Charger, this block leaves the quantity's visibility to Control_Agencer.
                    If Me._oClasseGestion.Ressource.Enregistrement.COD_UNITE_OEUVRE.Trim.Length > 0 Then
                        Me.txt_Quantite.LabelUnite = _oClasseGestion.Ressource.Enregistrement.UNITE_OEUVRERow.LIB_UNITE_OEUVRE
                    Else
                        Me.txt_Quantite.LabelUnite = String.Empty
                    End If
                Else
                    Me.ctl_Ressource.SetCode(String.Empty)
                    Me.ctl_Ressource.SetLibelle(String.Empty)
                End If

                If Me._oClasseGestion.Activite.EstCharger Then
                    Me.ctl_Activite.SetCode(Me._oClasseGestion.Activite.Enregistrement.COD_ACTIVITE)
                    Me.ctl_Activite.SetLibelle(Me._oClasseGestion.Activite.Enregistrement.LIB_ACTIVITE)
                Else
                    Me.ctl_Activite.SetCode(String.Empty)
                    Me.ctl_Activite.SetLibelle(String.Empty)
                End If

                'Affichage des compatibilités après action d'altération de la ressource
                Me.Control_Agencer()

            End If

        End If

        Me._blnActionEnCours = False

    End Sub

    ''' <summary>
    ''' A refused operation change restores every field from the task through a refresh with
    ''' eTypeActualisation.All; an accepted one only re-lays out the control.
    ''' </summary>
    Private Sub ctl_Activite_Changement_Code(ByRef sender As Object, ByRef e As System.EventArgs) Handles ctl_Activite.Changement_Code
        If Not Me._blnActionEnCours Then
            If Not Me._oClasseGestion.ChangeCodeActivite(Me.ctl_Activite.GetCode) Then
                'Actualise la valeur du controle si l'action de changer l'activite a échouée
                Me.Actualise_Affichage(eTypeActualisation.All)
            Else
                Me.Control_Agencer()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A blank or unparseable start date shows an error and cancels validation so focus stays in
    ''' the field, and the task's date is put back. Validated therefore commits only dates that
    ''' parse.
    ''' </summary>
    Private Sub dte_Debut_Reglage_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dte_Debut_Reglage.Validating
        If Me.dte_Debut_Reglage.Text.Trim.Length = 0 OrElse Not IsDate(dte_Debut_Reglage.Text) Then
            MessageBox.Show(_obag.Local.GetText(My.Resources.ID_RES, "_#1337", "La date saisie n'est pas valide", New String() {}), "DirectPlanning 2", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
            dte_Debut_Reglage.BoxDate = Me._oClasseGestion.Date_Debut_Tache

        End If
    End Sub

    ''' <summary>
    ''' Same check for the end date, without a message: the field is reset to the task's end date
    ''' and validation is cancelled.
    ''' </summary>
    Private Sub dte_Fin_Tache_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dte_Fin_Tache.Validating
        If Me.dte_Fin_Tache.Text.Trim.Length = 0 OrElse Not IsDate(dte_Fin_Tache.Text) Then
            dte_Fin_Tache.BoxDate = Me._oClasseGestion.Date_Fin_Tache
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Layout of the parent form stays suspended for the whole drag on the bar. The end event
    ''' resumes it, so the two events must come in pairs.
    ''' </summary>
    Private Sub prg_Entete_Etat_Avancement_Start(ByRef sender As Object, ByVal e As System.EventArgs) Handles prg_Entete.Etat_Avancement_Start_Changing
        Me.ParentForm.SuspendLayout()
    End Sub

    Private Sub prg_Entete_Etat_Avancement_End(ByRef sender As Object, ByVal e As System.EventArgs) Handles prg_Entete.Etat_Avancement_End_Changing
        Dim l_Etat As Integer = prg_Entete.Etat_Avancement

        ' Moving focus to the next control makes a field still being edited validate and commit
        ' before the progress is written.
        If Not Me.ParentForm.ActiveControl Is Nothing Then Me.ParentForm.ActiveControl.SelectNextControl(Me.ParentForm.ActiveControl, True, True, True, True)

        _oClasseGestion.Etat_Avancement = CShort(l_Etat)
        Me.ParentForm.ResumeLayout(True)
    End Sub

    Private Sub prg_Entete_Etat_Avancement_Change(ByRef sender As Object, ByVal e As System.EventArgs) Handles prg_Entete.Etat_Avancement_Change
    End Sub

#End Region

End Class
