' Edits one jour type record: its designation, its color and which factions are worked (a
' whole-day Jour faction, or any mix of Matin, Apres_Midi and Nuit), with one ctlDetailJourType
' control in flp_Controles for each active faction. Formulaire_Configurer prepares the record for
' the requested mode, places it in the form, then calls Formulaire_Agencer, which creates or
' removes the faction controls and resizes the window. The faction checkboxes change the flags on
' ClasseGestion and rebuild the layout. The shared _blnActionEnCours flag keeps checkbox events
' raised by code from running their handlers again. Validation checks each control's time ranges,
' then the order of the factions, then copies the form into the record before
' ClasseGestion.Valider runs.
Imports CalreVo.Kernel
Imports CalreVo.Resources
Imports CalreVo.Controls
Imports System.Windows.Forms
Imports CalreVo.ToolsCS
Imports DirectPlanning.AppLayer

''' <summary>
''' The form reaches its record and its faction details through the management object stored in
''' _oClassGestion, seen here through ClasseGestion.
''' </summary>
Public Class frmDetailJourTypeV2

#Region "Propriétés"
    ''' <summary>
    ''' Palette passed to frmColorPicker.Formulaire_Configurer each time the color dialog is opened.
    ''' </summary>
    Private _oPalette As claPaletteDP


#Region " Propriété(s) privée(s) "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Classe application attachée à cette fenêtre de consultation
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public ReadOnly Property ClasseGestion() As claAppGestionJour
        Get
            ' Casts the generic management object to claAppGestionJour so that jour type members
            ' such as Details_Jour, the faction flags, Ajouter and Copie can be reached. Like any
            ' CType on a reference, it returns Nothing when the field is Nothing and throws
            ' InvalidCastException when the field holds an incompatible type.
            Return CType(_oClassGestion, DirectPlanning.AppLayer.claAppGestionJour)
        End Get
    End Property
#End Region

#Region "Attributs"
    ''' <summary>
    ''' Week code passed to ClasseGestion.Ajouter when a new record is created.
    ''' </summary>
    Private _strCodeSemaine As String
    ''' <summary>
    ''' Object passed to ClasseGestion.Ajouter together with the week code and the category.
    ''' </summary>
    Private _objOption As Object
    ''' <summary>
    ''' Category passed to Ajouter at creation. Formulaire_Configurer also reads it to decide
    ''' whether btn_Suivant stays visible.
    ''' </summary>
    Private _eCategorie As eJourType
    ''' <summary>
    ''' Record color captured as a Color each time the record is placed into the form.
    ''' </summary>
    Private _Couleur_Initiale As Color


#End Region

#Region "Constantes"
    ''' <summary>
    ''' Default start and end times for each faction. When a faction checkbox is ticked, its pair is
    ''' written into DP_HEURE_DEBUT_FACTION and DP_HEURE_FIN_FACTION of the matching detail. Any
    ''' earlier times for that faction are replaced.
    ''' </summary>
    Dim CONST_FACTION_MATIN_DEBUT As TimeSpan
    Dim CONST_FACTION_MATIN_FIN As TimeSpan
    Dim CONST_FACTION_AP_DEBUT As TimeSpan
    Dim CONST_FACTION_AP_FIN As TimeSpan
    Dim CONST_FACTION_NUIT_DEBUT As TimeSpan
    Dim CONST_FACTION_NUIT_FIN As TimeSpan
    Dim CONST_FACTION_JOUR_DEBUT As TimeSpan
    Dim CONST_FACTION_JOUR_FIN As TimeSpan
#End Region

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Catégorie du jour type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Property Categorie() As eJourType
        Get
            Return _eCategorie
        End Get
        Set(ByVal Value As eJourType)
            ' Must be assigned before Formulaire_Configurer in creation mode, because
            ' Formulaire_Saisie_Initialiser passes it to Ajouter. After that it only controls
            ' whether btn_Suivant is shown.
            _eCategorie = Value
        End Set
    End Property
#End Region

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Code de la semaine si type de jour automatique ou saisonnière
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Property CodeSemaine() As String
        Get
            Return _strCodeSemaine
        End Get
        Set(ByVal Value As String)
            ' Read only when a new record is created, so it has to be set before
            ' Formulaire_Configurer is called with eModeSaisie.Creation.
            _strCodeSemaine = Value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Garde en cache un objet transmis par le contrôle d'ajout dans le jour type.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Property OptionAjout() As Object
        Get
            Return _objOption
        End Get
        Set(ByVal Value As Object)
            ' Forwarded unchanged to ClasseGestion.Ajouter at creation. It has no effect once the
            ' record exists.
            _objOption = Value
        End Set
    End Property

#Region "Méthodes"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Initialiser le formulaire de saisie
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub Formulaire_Saisie_Initialiser()

        ' Pending changes on the management object are cancelled first, so nothing from a previous
        ' entry is carried into the new record.
        _oClassGestion.Annuler()

        ' The checkboxes are cleared while the guard is set, so their CheckedChanged handlers
        ' return at once instead of changing faction flags or rebuilding the layout.
        _blnActionEnCours = True
        chk_ApresMidi.Checked = False
        chk_Jour.Checked = False
        chk_Matin.Checked = False
        chk_Nuit.Checked = False

        ' Removes every faction control and the "non travaillé" label, so Formulaire_Agencer
        ' rebuilds the panel from the new record alone.
        flp_Controles.Controls.Clear()

        _blnActionEnCours = True
        ' The current record is unloaded before Ajouter creates a new one with an empty code. If
        ' Ajouter fails, the form closes instead of showing a half-initialised entry.
        Me._oClassGestion.Decharger()
        If ClasseGestion.Ajouter("", _strCodeSemaine, _objOption, _eCategorie) Then

            ' Keeps the base form's row reference on the new record, so later base operations work
            ' on it.
            _rowDetail = _oClassGestion.Enregistrement

            f_Positionne_Donnees_Formulaire()

            Me.Formulaire_Agencer()

            ' Marks the new entry as not yet saved.
            _SaisieEnregistree = False
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns True at the first sign of a change. The checks run in this order: the management
    ''' object's own flag, the color, then each faction in the order Jour, Apres_Midi, Matin, Nuit.
    ''' For a faction, the panel control's Controler_Modifier or the detail's EstModifie counts as a
    ''' change. A faction whose detail is Nothing is skipped, even if a control with its name is
    ''' still in the panel.
    ''' </summary>
    Protected Overrides Function f_Controle_Modification() As Boolean

        If ClasseGestion.EstModifie Then
            Return True
        End If

        ' The record stores the color as an ARGB integer (see
        ' f_Positionne_Donnees_Enregistrement), so the box color is converted the same way before
        ' comparing. A color picked in the dialog counts as a change until it is saved. Picking
        ' the original color again does not count as a change.
        If ClasseGestion.Enregistrement.COULEUR <> txt_Couleur.BoxRoBackColor.ToArgb Then
            Return True
        End If


        Dim oDetailForm As ctlDetailJourType
        ' Controls are found by the names given to them in Formulaire_Agencer ("Jour",
        ' "Apres_Midi", "Matin", "Nuit"). If a name is not found, only the detail's own EstModifie
        ' is checked.
        If ClasseGestion.Details_Jour(eFaction.Jour) IsNot Nothing Then
            If Me.flp_Controles.Controls("Jour") IsNot Nothing Then
                oDetailForm = CType(Me.flp_Controles.Controls("Jour"), ctlDetailJourType)
                If oDetailForm.Controler_Modifier Then
                    Return True
                End If
            End If
            ' The detail is viewed as claAppGestionRoot to read EstModifie. This catches changes
            ' made to the detail directly, such as the default times written by the checkbox
            ' handlers.
            If CType(ClasseGestion.Details_Jour(eFaction.Jour), claAppGestionRoot).EstModifie Then
                Return True
            End If
        End If

        ' Same two checks as for Jour, applied to the Apres_Midi faction.
        If ClasseGestion.Details_Jour(eFaction.ApresMidi) IsNot Nothing Then
            If Me.flp_Controles.Controls("Apres_Midi") IsNot Nothing Then
                oDetailForm = CType(Me.flp_Controles.Controls("Apres_Midi"), ctlDetailJourType)
                If oDetailForm.Controler_Modifier Then
                    Return True
                End If
            End If
            If CType(ClasseGestion.Details_Jour(eFaction.ApresMidi), claAppGestionRoot).EstModifie Then
                Return True
            End If

        End If

        ' Same two checks applied to the Matin faction.
        If ClasseGestion.Details_Jour(eFaction.Matin) IsNot Nothing Then
            If Me.flp_Controles.Controls("Matin") IsNot Nothing Then
                oDetailForm = CType(Me.flp_Controles.Controls("Matin"), ctlDetailJourType)
                If oDetailForm.Controler_Modifier Then
                    Return True
                End If
            End If
            If CType(ClasseGestion.Details_Jour(eFaction.Matin), claAppGestionRoot).EstModifie Then
                Return True
            End If
        End If

        ' Same two checks applied to the Nuit faction.
        If ClasseGestion.Details_Jour(eFaction.Nuit) IsNot Nothing Then
            If Me.flp_Controles.Controls("Nuit") IsNot Nothing Then
                oDetailForm = CType(Me.flp_Controles.Controls("Nuit"), ctlDetailJourType)
                If oDetailForm.Controler_Modifier Then
                    Return True
                End If
            End If
            If CType(ClasseGestion.Details_Jour(eFaction.Nuit), claAppGestionRoot).EstModifie Then
                Return True
            End If
        End If

        ' No source reported a change.
        Return False

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Configuration du formulaire à l'ouverture
    ''' </summary>
    ''' <param name="p_Mode"></param>
    ''' <param name="p_strCodeJour"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Overloads Overrides Function Formulaire_Configurer(ByVal p_Mode As eModeSaisie, Optional ByVal p_strCodeJour As Object = Nothing) As Boolean
        ' The guard is raised before the base configuration so that checkbox events raised while
        ' loading are ignored. It is cleared near the end of this method, and the early returns
        ' below exit with it still set.
        _blnActionEnCours = True
        If Not MyBase.Formulaire_Configurer(p_Mode, p_strCodeJour) Then Return False

        ' Creation builds a blank record. If p_strCodeJour holds a non-blank code, the existing
        ' jour type is loaded read-only into a separate management object and copied into the new
        ' record. A code that is blank after Trim, such as "  ", gives an empty new record.
        If p_Mode = eModeSaisie.Creation Then

            Me.Formulaire_Saisie_Initialiser()

            If p_strCodeJour IsNot Nothing AndAlso p_strCodeJour.ToString.Trim.Length > 0 Then

                Dim oGestionJourOri = New claAppGestionJour(_oBag, _oPlanning)
                oGestionJourOri.Lecture_Seule = True
                If oGestionJourOri.Charger(p_strCodeJour) Then

                    ClasseGestion.Copie(oGestionJourOri, False, True)
                    ' The new designation comes from resource "_#0125", with the source record's
                    ' designation passed as its argument. This marks the new record as derived
                    ' from the source.
                    ClasseGestion.LIB_JOUR_TYPE = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0125", "Modification de %1", oGestionJourOri.LIB_JOUR_TYPE)


                End If

            End If

            ' Data was already placed in the form inside Formulaire_Saisie_Initialiser, before the
            ' copy. It is placed again so that the copied designation, color and flags appear.
            Me.f_Positionne_Donnees_Formulaire()

        ElseIf p_Mode = eModeSaisie.Duplication Then
            ' Any mode other than Creation or Duplication loads the record named by p_strCodeJour.
            Me.Formulaire_Saisie_Dupliquer(CStr(p_strCodeJour))
        Else
            Me.Formulaire_Saisie_Charger(p_strCodeJour)
        End If

        ' When _Btn_Escape_clic is set, configuration returns False before localisation and layout
        ' run.
        If _Btn_Escape_clic Then Return False

        ' Localisation runs before layout. When the faction registry setting is off,
        ' Formulaire_Agencer then replaces the "Jour" label set here with "Travaillé".
        Me.Formulaire_Localiser()

        Me.Formulaire_Agencer()

        ' Only Standard categories keep btn_Suivant visible.
        If _eCategorie <> eJourType.Standard Then
            btn_Suivant.Visible = False
        End If


        _FormulaireCharge = True
        ' Gives the designation box focus when it can take it, for example when it is visible and
        ' enabled.
        If txt_Designation.CanFocus Then Me.ActiveControl = txt_Designation

        _blnActionEnCours = False

        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Procédure de suspension de contrôle sur les controles présents
    ''' </summary>
    ''' <param name="p_Suspend"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub Controle_Suspend(ByVal p_Suspend As Boolean)
        ' Calls must come in pairs: True, then False. Suspending goes from the form down to each
        ' panel child; resuming goes in reverse, children first and the form last.
        If p_Suspend Then
            Me.SuspendLayout()

            Me.flp_Controles.SuspendLayout()

            For Each oControle As Windows.Forms.Control In Me.flp_Controles.Controls

                oControle.SuspendLayout()
            Next
        Else
            For Each oControle As Windows.Forms.Control In Me.flp_Controles.Controls

                oControle.ResumeLayout()
            Next

            Me.flp_Controles.ResumeLayout()

            Me.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Handles the Agencer event of a detail control and recomputes only the window height. Other
    ''' controls are not created, removed or made read-only here.
    ''' </summary>
    Private Sub f_Agencer_Control(ByRef sender As Object, ByVal e As System.EventArgs)
        Controle_Suspend(True)

        ' With the faction registry setting off, the faction group and its line are hidden and
        ' grp_Jour moves up. The Jour checkbox then stands for a simple worked/not-worked choice,
        ' hence the "Travaillé" label.
        If Not _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Calendrier, eSousChapitreSysRegistre_General.Calendrier_TYPE, ecleSysRegistre_Calendrier.Calendrier_FACTION) Then
            Me.Height = 158
            Me.grp_Factions.Visible = False
            Me.grp_Jour.Top = 38
            Me.ln_Faction.Visible = False
            Me.chk_Jour.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3116", "Travaillé")
        Else
            Me.Height = 180
            Me.grp_Jour.Top = 76
            Me.ln_Faction.Visible = True
            Me.grp_Factions.Visible = True

        End If

        ' Starts from 158 or 180 and adds, for each detail control, its height plus 5, plus 4 for
        ' every panel child. Example with factions on and two detail controls 60 high: 180 + 2 ×
        ' (60 + 5 + 4) = 318. Formulaire_Agencer uses a different formula for the same layout
        ' (base + each height + 5, plus 10).
        For Each oControle As Windows.Forms.Control In Me.flp_Controles.Controls
            ' The type test is exact, so only controls whose runtime type is ctlDetailJourType
            ' itself are measured, not derived types.
            If oControle.GetType Is GetType(ctlDetailJourType) Then
                Me.Height += CType(oControle, ctlDetailJourType).Height + 5
            End If
            Me.Height += 4
        Next

        Controle_Suspend(False)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Agencer le formulaire
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub Formulaire_Agencer()
        ' Rebuilds the panel from the current record. The guard stops the ReadOnly and layout
        ' changes from firing the checkbox handlers again. Layout is suspended until the final
        ' height has been set.
        _blnActionEnCours = True
        Controle_Suspend(True)
        Dim iHauteur As Integer


        If Not _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Calendrier, eSousChapitreSysRegistre_General.Calendrier_TYPE, ecleSysRegistre_Calendrier.Calendrier_FACTION) Then
            iHauteur = 158
            Me.grp_Factions.Visible = False
            Me.grp_Jour.Top = 38
            Me.ln_Faction.Visible = False
            Me.chk_Jour.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3116", "Travaillé")
        Else
            iHauteur = 180
            Me.grp_Jour.Top = 76
            Me.ln_Faction.Visible = True
            Me.grp_Factions.Visible = True
        End If

        ' Faction checkboxes are locked in consultation mode and also when the record is not
        ' FLAG_SUPPRIMABLE. Because Or does not short-circuit, Enregistrement is read even in
        ' consultation.
        Me.chk_ApresMidi.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)
        Me.chk_Jour.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)
        Me.chk_Matin.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)
        Me.chk_Nuit.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)


        ' The color box can never be typed into. Its two buttons, the picker and the automatic
        ' next color, are its only inputs, and both are disabled in consultation.
        Me.txt_Couleur.ReadOnly = True

        Me.txt_Couleur.RbtnEnabled = (_ModeSaisie <> eModeSaisie.Consultation)
        Me.txt_Couleur.Rbtn2Enabled = (_ModeSaisie <> eModeSaisie.Consultation)
        Me.txt_Designation.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation)


        ' pour chaque faction, si active, alors charger les controles

        If CType(ClasseGestion, claAppGestionRoot).EstCharger Then

            ' The four faction blocks follow the same rule. If the faction flag is active and its
            ' detail exists and is loaded, a control named after the faction is created once, or
            ' reused if already there. If the flag is inactive or the detail is Nothing, the
            ' control is detached and destroyed. An active flag with a detail that is not loaded
            ' leaves the panel as it is.
            If ClasseGestion.Enregistrement.FLAG_FACTION_JOUR_ACTIVE Then
                ' charger le controle de faction jour

                Dim oDetailForm As ctlDetailJourType

                If ClasseGestion.Details_Jour(eFaction.Jour) IsNot Nothing Then
                    If CType(ClasseGestion.Details_Jour(eFaction.Jour), claAppGestionRoot).EstCharger Then
                        ' The control is created only once for each faction. Later layouts reuse
                        ' it, so the values typed into it survive a rebuild.
                        If Me.flp_Controles.Controls("Jour") Is Nothing Then
                            ' Création du controle
                            oDetailForm = New ctlDetailJourType
                            oDetailForm.Name = "Jour"
                            oDetailForm.Controle_Configurer(_oBag, _oPlanning, ClasseGestion.Details_Jour(eFaction.Jour))
                            Me.flp_Controles.Controls.Add(oDetailForm)
                            ' Agencer leads to the height recalculation. The two date events lead
                            ' to the overlap checks against the neighbouring factions.
                            AddHandler oDetailForm.Agencer, AddressOf f_Agencer_Control

                            AddHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                            AddHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin
                            ' Same lock rule as the faction checkboxes.
                            oDetailForm.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)
                        Else
                            oDetailForm = CType(Me.flp_Controles.Controls("Jour"), ctlDetailJourType)
                            oDetailForm.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)
                        End If
                    End If
                Else
                    If Me.flp_Controles.Controls("Jour") IsNot Nothing Then
                        ' Supprimer le controle
                        oDetailForm = CType(Me.flp_Controles.Controls("Jour"), ctlDetailJourType)

                        ' Handlers are detached before the control is destroyed, so a removed
                        ' control can no longer call back into this form.
                        RemoveHandler oDetailForm.Agencer, AddressOf f_Agencer_Control
                        RemoveHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                        RemoveHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin
                        oDetailForm.Controle_Detruire()
                        Me.flp_Controles.Controls.Remove(oDetailForm)
                    End If

                End If
            Else
                ' The Jour flag is off, so any Jour control left from an earlier state is removed
                ' the same way.
                If Me.flp_Controles.Controls("Jour") IsNot Nothing Then
                    ' Supprimer le controle
                    Dim oDetailForm As ctlDetailJourType = CType(Me.flp_Controles.Controls("Jour"), ctlDetailJourType)

                    RemoveHandler oDetailForm.Agencer, AddressOf f_Agencer_Control
                    RemoveHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                    RemoveHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin
                    oDetailForm.Controle_Detruire()
                    Me.flp_Controles.Controls.Remove(oDetailForm)
                End If

            End If

            ' Matin block. Unlike Jour, its control is given a fixed child index.
            If ClasseGestion.Enregistrement.FLAG_FACTION_MATIN_ACTIVE Then

                Dim oDetailForm As ctlDetailJourType

                If ClasseGestion.Details_Jour(eFaction.Matin) IsNot Nothing Then
                    If CType(ClasseGestion.Details_Jour(eFaction.Matin), claAppGestionRoot).EstCharger Then
                        If Me.flp_Controles.Controls("Matin") Is Nothing Then
                            ' Création du controle
                            oDetailForm = New ctlDetailJourType
                            oDetailForm.Name = "Matin"
                            oDetailForm.Controle_Configurer(_oBag, _oPlanning, ClasseGestion.Details_Jour(eFaction.Matin))
                            Me.flp_Controles.Controls.Add(oDetailForm)
                            AddHandler oDetailForm.Agencer, AddressOf f_Agencer_Control
                            AddHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                            AddHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin
                            ' Child indices 1, 2 and 3 keep Matin before Apres_Midi before Nuit in
                            ' the flow panel. The index is applied again on reuse, so the order
                            ' holds after other factions are added or removed.
                            Me.flp_Controles.Controls.SetChildIndex(oDetailForm, 1)
                            oDetailForm.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)
                        Else
                            oDetailForm = CType(Me.flp_Controles.Controls("Matin"), ctlDetailJourType)
                            Me.flp_Controles.Controls.SetChildIndex(oDetailForm, 1)
                            oDetailForm.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)
                        End If
                    End If
                Else
                    If Me.flp_Controles.Controls("Matin") IsNot Nothing Then
                        ' Supprimer le controle
                        oDetailForm = CType(Me.flp_Controles.Controls("Matin"), ctlDetailJourType)

                        RemoveHandler oDetailForm.Agencer, AddressOf f_Agencer_Control
                        RemoveHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                        RemoveHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin
                        oDetailForm.Controle_Detruire()
                        Me.flp_Controles.Controls.Remove(oDetailForm)
                    End If

                End If
            Else
                If Me.flp_Controles.Controls("Matin") IsNot Nothing Then
                    ' Supprimer le controle
                    Dim oDetailForm As ctlDetailJourType = CType(Me.flp_Controles.Controls("Matin"), ctlDetailJourType)

                    RemoveHandler oDetailForm.Agencer, AddressOf f_Agencer_Control
                    RemoveHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                    RemoveHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin
                    oDetailForm.Controle_Detruire()
                    Me.flp_Controles.Controls.Remove(oDetailForm)
                End If

            End If


            ' Apres_Midi block, using the same create, reuse and remove rule with child index 2.
            If ClasseGestion.Enregistrement.FLAG_FACTION_APRESMIDI_ACTIVE Then

                Dim oDetailForm As ctlDetailJourType

                If ClasseGestion.Details_Jour(eFaction.ApresMidi) IsNot Nothing Then
                    If CType(ClasseGestion.Details_Jour(eFaction.ApresMidi), claAppGestionRoot).EstCharger Then
                        If Me.flp_Controles.Controls("Apres_Midi") Is Nothing Then
                            ' Création du controle
                            oDetailForm = New ctlDetailJourType
                            oDetailForm.Name = "Apres_Midi"
                            oDetailForm.Controle_Configurer(_oBag, _oPlanning, ClasseGestion.Details_Jour(eFaction.ApresMidi))
                            Me.flp_Controles.Controls.Add(oDetailForm)
                            AddHandler oDetailForm.Agencer, AddressOf f_Agencer_Control
                            AddHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                            AddHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin
                            Me.flp_Controles.Controls.SetChildIndex(oDetailForm, 2)
                            oDetailForm.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)
                        Else
                            oDetailForm = CType(Me.flp_Controles.Controls("Apres_Midi"), ctlDetailJourType)
                            Me.flp_Controles.Controls.SetChildIndex(oDetailForm, 2)
                            oDetailForm.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)
                        End If
                    End If
                Else
                    If Me.flp_Controles.Controls("Apres_Midi") IsNot Nothing Then
                        ' Supprimer le controle
                        oDetailForm = CType(Me.flp_Controles.Controls("Apres_Midi"), ctlDetailJourType)

                        RemoveHandler oDetailForm.Agencer, AddressOf f_Agencer_Control
                        RemoveHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                        RemoveHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin
                        oDetailForm.Controle_Detruire()
                        Me.flp_Controles.Controls.Remove(oDetailForm)
                    End If

                End If
            Else
                If Me.flp_Controles.Controls("Apres_Midi") IsNot Nothing Then
                    ' Supprimer le controle
                    Dim oDetailForm As ctlDetailJourType = CType(Me.flp_Controles.Controls("Apres_Midi"), ctlDetailJourType)
                    RemoveHandler oDetailForm.Agencer, AddressOf f_Agencer_Control
                    RemoveHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                    RemoveHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin

                    oDetailForm.Controle_Detruire()
                    Me.flp_Controles.Controls.Remove(oDetailForm)
                End If

            End If

            ' Nuit block, using the same rule with child index 3.
            If ClasseGestion.Enregistrement.FLAG_FACTION_NUIT_ACTIVE Then

                Dim oDetailForm As ctlDetailJourType

                If ClasseGestion.Details_Jour(eFaction.Nuit) IsNot Nothing Then
                    If CType(ClasseGestion.Details_Jour(eFaction.Nuit), claAppGestionRoot).EstCharger Then

                        If Me.flp_Controles.Controls("Nuit") Is Nothing Then
                            ' Création du controle
                            oDetailForm = New ctlDetailJourType
                            oDetailForm.Name = "Nuit"
                            oDetailForm.Controle_Configurer(_oBag, _oPlanning, ClasseGestion.Details_Jour(eFaction.Nuit))
                            Me.flp_Controles.Controls.Add(oDetailForm)
                            AddHandler oDetailForm.Agencer, AddressOf f_Agencer_Control
                            AddHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                            AddHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin
                            Me.flp_Controles.Controls.SetChildIndex(oDetailForm, 3)
                            oDetailForm.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)
                        Else
                            oDetailForm = CType(Me.flp_Controles.Controls("Nuit"), ctlDetailJourType)
                            Me.flp_Controles.Controls.SetChildIndex(oDetailForm, 3)
                            oDetailForm.ReadOnly = (_ModeSaisie = eModeSaisie.Consultation Or Not ClasseGestion.Enregistrement.FLAG_SUPPRIMABLE)
                        End If
                    End If
                Else
                    If Me.flp_Controles.Controls("Nuit") IsNot Nothing Then
                        ' Supprimer le controle
                        oDetailForm = CType(Me.flp_Controles.Controls("Nuit"), ctlDetailJourType)

                        RemoveHandler oDetailForm.Agencer, AddressOf f_Agencer_Control
                        RemoveHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                        RemoveHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin
                        oDetailForm.Controle_Detruire()
                        Me.flp_Controles.Controls.Remove(oDetailForm)
                    End If

                End If
            Else
                If Me.flp_Controles.Controls("Nuit") IsNot Nothing Then
                    ' Supprimer le controle
                    Dim oDetailForm As ctlDetailJourType
                    oDetailForm = CType(Me.flp_Controles.Controls("Nuit"), ctlDetailJourType)

                    RemoveHandler oDetailForm.Agencer, AddressOf f_Agencer_Control
                    RemoveHandler oDetailForm.Changement_Date_Debut, AddressOf f_Changement_Date_Debut
                    RemoveHandler oDetailForm.Changement_Date_Fin, AddressOf f_Changement_Date_Fin
                    oDetailForm.Controle_Detruire()
                    Me.flp_Controles.Controls.Remove(oDetailForm)
                End If
            End If
        End If

        ' Forcer le réaffichage
        Me.flp_Controles.Refresh()

        ' When no faction flag is active, a centred "Jour non travaillé" label is added once under
        ' the name lbl_NT. When any faction is active, that label is removed.
        If Not Me.ClasseGestion.FLAG_FACTION_APRESMIDI_ACTIVE AndAlso _
        Not Me.ClasseGestion.FLAG_FACTION_JOUR_ACTIVE AndAlso _
        Not Me.ClasseGestion.FLAG_FACTION_MATIN_ACTIVE AndAlso _
        Not Me.ClasseGestion.FLAG_FACTION_NUIT_ACTIVE Then
            Dim oLabel As New Windows.Forms.Label
            If Me.flp_Controles.Controls("lbl_NT") Is Nothing Then

                oLabel.Name = "lbl_NT"
                flp_Controles.Controls.Add(oLabel)
                oLabel.Dock = DockStyle.Fill
                oLabel.Visible = True
                oLabel.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1525", "Jour non travaillé")
                oLabel.TextAlign = ContentAlignment.MiddleCenter
                oLabel.AutoSize = True
            End If
        Else
            Dim oLabel As New Windows.Forms.Label
            oLabel = CType(Me.flp_Controles.Controls("lbl_NT"), Windows.Forms.Label)
            If oLabel IsNot Nothing Then
                Me.flp_Controles.Controls.Remove(oLabel)
            End If
        End If

        ' The panel gets exactly the height of its detail controls and label, plus 5 each, and the
        ' form adds its base height and a 10 margin. Example with factions on and Matin and
        ' Apres_Midi controls 60 high: panel 130, form 180 + 130 + 10 = 320.
        Dim iHauteurFLP As Integer = 0
        For Each oControle As Windows.Forms.Control In Me.flp_Controles.Controls
            If oControle.GetType Is GetType(ctlDetailJourType) Then
                iHauteurFLP = iHauteurFLP + (oControle.Height + 5)
            ElseIf oControle.GetType Is GetType(Windows.Forms.Label) Then
                iHauteurFLP = iHauteurFLP + (oControle.Height + 5)
            End If
        Next

        flp_Controles.Height = iHauteurFLP

        Me.Height = iHauteur + Me.flp_Controles.Height + 10

        ' Height changes move the window's visual centre, so a form opened centred on screen is
        ' centred again.
        If Me.StartPosition = FormStartPosition.CenterScreen Then
            Me.CenterToScreen()
        End If
        Controle_Suspend(False)
        _blnActionEnCours = False
    End Sub

    ''' <summary>
    ''' Each caption is read from its resource key, with the French text as fallback.
    ''' </summary>
    Protected Overrides Sub Formulaire_Localiser()
        MyBase.Formulaire_Localiser()

        Me.txt_Designation.LabelText = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0273", "Désignation")
        Me.ln_Faction.Text = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3117", "Factions travaillées")
        Me.chk_Matin.LabelText = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3118", "Matin")
        Me.chk_ApresMidi.LabelText = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3119", "Après-midi")
        Me.chk_Nuit.LabelText = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3120", "Nuit")
        Me.chk_Jour.LabelText = Me._oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0649", "Jour")
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Positionner les données de l'enregistrement
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub f_Positionne_Donnees_Enregistrement()
        ' Copies the form into the record: the designation first, then each faction control saves
        ' its own times through Controle_Sauvegarde, then the color as an ARGB integer. Nothing is
        ' written when no record is loaded.
        _blnActionEnCours = True
        If ClasseGestion IsNot Nothing AndAlso CType(ClasseGestion, claAppGestionRoot).EstCharger Then
            ClasseGestion.Enregistrement.LIB_JOUR_TYPE = txt_Designation.BoxText

            For Each oControle As Windows.Forms.Control In Me.flp_Controles.Controls
                If oControle.GetType Is GetType(ctlDetailJourType) Then
                    CType(oControle, ctlDetailJourType).Controle_Sauvegarde()
                End If
            Next
            ClasseGestion.Enregistrement.COULEUR = txt_Couleur.BoxRoBackColor.ToArgb


        End If
        _blnActionEnCours = False
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Positionnement des données de l'enregistrement dans le formulaire
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub f_Positionne_Donnees_Formulaire()
        ' Copies the record into the form. The checkboxes are changed under the guard so their
        ' handlers do not reset faction times.
        _blnActionEnCours = True

        Me.txt_Designation.BoxText = ClasseGestion.Enregistrement.LIB_JOUR_TYPE
        _Couleur_Initiale = Color.FromArgb(ClasseGestion.Enregistrement.COULEUR)
        Me.txt_Couleur.BoxRoBackColor = Color.FromArgb(ClasseGestion.Enregistrement.COULEUR)

        If ClasseGestion IsNot Nothing AndAlso CType(ClasseGestion, claAppGestionRoot).EstCharger Then
            ' If the record carries the Jour flag together with a partial faction flag, the later
            ' branches untick Jour. The partial faction wins, for example Jour and Matin both set
            ' gives only chk_Matin ticked. Boxes are only ever ticked here, so unticked boxes rely
            ' on the earlier reset in Formulaire_Saisie_Initialiser.
            If Me.ClasseGestion.FLAG_FACTION_JOUR_ACTIVE Then
                Me.chk_Jour.Checked = True
                Me.chk_ApresMidi.Checked = False
                Me.chk_Matin.Checked = False
                Me.chk_Nuit.Checked = False
            End If
            If Me.ClasseGestion.FLAG_FACTION_NUIT_ACTIVE Then
                Me.chk_Nuit.Checked = True
                Me.chk_Jour.Checked = False
            End If
            If Me.ClasseGestion.FLAG_FACTION_MATIN_ACTIVE Then
                Me.chk_Matin.Checked = True
                Me.chk_Jour.Checked = False
            End If
            If Me.ClasseGestion.FLAG_FACTION_APRESMIDI_ACTIVE Then
                Me.chk_ApresMidi.Checked = True
                Me.chk_Jour.Checked = False
            End If

        End If
        _blnActionEnCours = False

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Gestion d'affichage du titre de la form.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Protected Overrides Sub Formulaire_Gestion_Titre()
        ' The title is left unchanged when no code field name is set or nothing is loaded.
        If _strNomChampCode.Trim.Length <= 0 Then Exit Sub
        If _oClassGestion Is Nothing OrElse Not _oClassGestion.EstCharger Then Exit Sub
        ' Modification and Consultation show the record's designation, while Duplication shows
        ' Code_Dupliquer. Modes not listed leave the title as it is.
        Select Case _ModeSaisie

            Case eModeSaisie.Creation
                Me.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0105", "Création : %1", _strTitreFenetre)
            Case eModeSaisie.Modification

                Me.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1521", "Modification : %1 < %2 >", _strTitreFenetre, _oClassGestion.Enregistrement("LIB_JOUR_TYPE").ToString)
            Case eModeSaisie.Duplication

                Me.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1522", "Duplication : %1 < %2 >", _strTitreFenetre, _oClassGestion.Code_Dupliquer)
            Case eModeSaisie.Consultation

                Me.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1523", "Consultation : %1 < %2 >", _strTitreFenetre, _oClassGestion.Enregistrement("LIB_JOUR_TYPE").ToString)
        End Select
    End Sub

    ''' <summary>
    ''' Checks run from the cheapest to the final one: each faction control's own time ranges, then
    ''' the order between factions, then the business validation. p_strMessage carries the first
    ''' failure back to the caller.
    ''' </summary>
    Protected Overrides Function Formulaire_Saisie_Valider(ByRef p_strMessage As String) As Boolean


        For Each oControle As Windows.Forms.Control In Me.flp_Controles.Controls
            If oControle.GetType Is GetType(ctlDetailJourType) Then
                Dim oDetailControle As ctlDetailJourType = CType(oControle, ctlDetailJourType)

                ' Stops at the first control whose ranges are invalid and returns one generic
                ' message, not one message per control.
                If Not oDetailControle.Controle_Valider Then
                    p_strMessage = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3121", "Au moins une plage horaire n'est pas valide")

                    Return False
                End If
            End If
        Next


        ' Overlap is checked between morning and afternoon, afternoon and night, and morning and
        ' night when the afternoon is inactive, and only when the whole-day mode is off. If either
        ' control of a pair is missing from the panel, that pair is skipped.
        If Not ClasseGestion.FLAG_FACTION_JOUR_ACTIVE Then
            ' And evaluates both flags. The pair is checked only when both factions are active.
            If ClasseGestion.FLAG_FACTION_APRESMIDI_ACTIVE And ClasseGestion.FLAG_FACTION_MATIN_ACTIVE Then
                Dim oDetailFormApresMidi As ctlDetailJourType = CType(Me.flp_Controles.Controls("Apres_Midi"), ctlDetailJourType)
                Dim oDetailFormMatin As ctlDetailJourType = CType(Me.flp_Controles.Controls("Matin"), ctlDetailJourType)

                If oDetailFormApresMidi IsNot Nothing AndAlso oDetailFormMatin IsNot Nothing Then
                    ' An overlap is an earlier faction ending strictly after the next one starts,
                    ' so equal times pass. For example, Matin ending at noon and Apres_Midi
                    ' starting at noon is accepted, while Apres_Midi starting half an hour earlier
                    ' is rejected.
                    If oDetailFormMatin.ClasseGestion.DP_HEURE_FIN_FACTION > oDetailFormApresMidi.ClasseGestion.DP_HEURE_DEBUT_FACTION Then
                        p_strMessage = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3122", "Les factions ne peuvent pas se chevaucher")

                        Return False
                    End If

                End If
            End If
            If ClasseGestion.FLAG_FACTION_APRESMIDI_ACTIVE And ClasseGestion.FLAG_FACTION_NUIT_ACTIVE Then
                Dim oDetailFormApresMidi As ctlDetailJourType = CType(Me.flp_Controles.Controls("Apres_Midi"), ctlDetailJourType)
                Dim oDetailFormNuit As ctlDetailJourType = CType(Me.flp_Controles.Controls("Nuit"), ctlDetailJourType)

                If oDetailFormApresMidi IsNot Nothing AndAlso oDetailFormNuit IsNot Nothing Then
                    If oDetailFormApresMidi.ClasseGestion.DP_HEURE_FIN_FACTION > oDetailFormNuit.ClasseGestion.DP_HEURE_DEBUT_FACTION Then
                        p_strMessage = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3122", "Les factions ne peuvent pas se chevaucher")

                        Return False
                    End If

                End If
            End If
            ' Matin is compared with Nuit only when Apres_Midi is inactive. Otherwise the two
            ' checks above already link them through Apres_Midi.
            If ClasseGestion.FLAG_FACTION_MATIN_ACTIVE And ClasseGestion.FLAG_FACTION_NUIT_ACTIVE And Not ClasseGestion.FLAG_FACTION_APRESMIDI_ACTIVE Then
                Dim oDetailFormMatin As ctlDetailJourType = CType(Me.flp_Controles.Controls("Matin"), ctlDetailJourType)
                Dim oDetailFormNuit As ctlDetailJourType = CType(Me.flp_Controles.Controls("Nuit"), ctlDetailJourType)

                If oDetailFormMatin IsNot Nothing AndAlso oDetailFormNuit IsNot Nothing Then
                    If oDetailFormMatin.ClasseGestion.DP_HEURE_FIN_FACTION > oDetailFormNuit.ClasseGestion.DP_HEURE_DEBUT_FACTION Then
                        p_strMessage = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3122", "Les factions ne peuvent pas se chevaucher")

                        Return False
                    End If

                End If
            End If
        End If

        ' The record is written from the form only after the panel checks have passed.
        ' ClasseGestion.Valider then sees the values typed by the user.
        Me.f_Positionne_Donnees_Enregistrement()

        Dim iMessage As Integer = -1

        ' Message events are switched off so Valider does not raise them itself. On failure, the
        ' last message is read from Dernier_Message and returned, and the event flag is turned
        ' back on in both outcomes.
        CType(ClasseGestion, claAppGestionRoot).Active_Evenement_Message = False
        If Not ClasseGestion.Valider(iMessage) Then
            Select Case iMessage

                Case 1

                Case 2

            End Select
            CType(ClasseGestion, claAppGestionRoot).Active_Evenement_Message = True
            p_strMessage = _oClassGestion.Dernier_Message

            Return False
        Else
            CType(ClasseGestion, claAppGestionRoot).Active_Evenement_Message = True
        End If

        Return True
    End Function
#End Region

#Region "Evènements"


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Changement de la date de début d'un detai jour type
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub f_Changement_Date_Debut(ByRef sender As Object, ByVal e As EventArgs)
        ' Runs when a faction control's start time changes. The start is compared with the end of
        ' the active faction just before it: Apres_Midi with Matin, and Nuit with Apres_Midi, or
        ' with Matin when Apres_Midi is missing or inactive. Jour and Matin starts are not
        ' checked. Only an error marker is shown; nothing is changed and nothing is blocked,
        ' because blocking happens in Formulaire_Saisie_Valider.
        Dim oDetailControle As ctlDetailJourType = CType(sender, ctlDetailJourType)
        Dim oDetailControleLier As claAppGestionDetailJour


        ' The whole-day faction has no neighbours to compare with.
        If oDetailControle.ClasseGestion.FACTION = eFaction.Jour Then
            Exit Sub
        End If

        If oDetailControle.ClasseGestion.FACTION = eFaction.ApresMidi Then
            oDetailControleLier = ClasseGestion.Details_Jour(eFaction.Matin)

            ' The neighbour's times are read from ClasseGestion.Details_Jour, not from its panel
            ' control. This compares the values already held by that detail.
            If oDetailControleLier IsNot Nothing AndAlso ClasseGestion.FLAG_FACTION_MATIN_ACTIVE AndAlso oDetailControleLier.DP_HEURE_FIN_FACTION > oDetailControle.ClasseGestion.DP_HEURE_DEBUT_FACTION Then
                oDetailControle.Affiche_Erreur_Debut()
            End If
        End If

        If oDetailControle.ClasseGestion.FACTION = eFaction.Nuit Then
            oDetailControleLier = ClasseGestion.Details_Jour(eFaction.ApresMidi)

            If oDetailControleLier IsNot Nothing AndAlso ClasseGestion.FLAG_FACTION_APRESMIDI_ACTIVE Then
                If oDetailControleLier.DP_HEURE_FIN_FACTION > oDetailControle.ClasseGestion.DP_HEURE_DEBUT_FACTION Then
                    oDetailControle.Affiche_Erreur_Debut()
                End If
            Else

                ' Example: Nuit starts at 20:00, Apres_Midi is inactive and Matin ends at 21:00,
                ' so the Nuit start is marked as an error.
                oDetailControleLier = ClasseGestion.Details_Jour(eFaction.Matin)

                If oDetailControleLier IsNot Nothing AndAlso ClasseGestion.FLAG_FACTION_MATIN_ACTIVE AndAlso oDetailControleLier.DP_HEURE_FIN_FACTION > oDetailControle.ClasseGestion.DP_HEURE_DEBUT_FACTION Then
                    oDetailControle.Affiche_Erreur_Debut()
                End If
            End If

        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Changement de la date de fin d'un detai jour type
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub f_Changement_Date_Fin(ByRef sender As Object, ByVal e As EventArgs)
        ' Mirror of the start-time check. A Matin end is compared with the Apres_Midi start, or
        ' with the Nuit start when Apres_Midi is missing or inactive. An Apres_Midi end is
        ' compared with the Nuit start. A Nuit end is not checked. A strict comparison is used, so
        ' an end equal to the next start is accepted.
        Dim oDetailControle As ctlDetailJourType = CType(sender, ctlDetailJourType)
        Dim oDetailControleLier As claAppGestionDetailJour

        If oDetailControle.ClasseGestion.FACTION = eFaction.Jour Then
            Exit Sub
        End If
        If oDetailControle.ClasseGestion.FACTION = eFaction.Matin Then
            oDetailControleLier = ClasseGestion.Details_Jour(eFaction.ApresMidi)
            If oDetailControleLier IsNot Nothing AndAlso ClasseGestion.FLAG_FACTION_APRESMIDI_ACTIVE Then
                If oDetailControleLier.DP_HEURE_DEBUT_FACTION < oDetailControle.ClasseGestion.DP_HEURE_FIN_FACTION Then
                    oDetailControle.Affiche_Erreur_Fin()
                End If
            Else
                oDetailControleLier = ClasseGestion.Details_Jour(eFaction.Nuit)
                If oDetailControleLier IsNot Nothing AndAlso ClasseGestion.FLAG_FACTION_NUIT_ACTIVE AndAlso oDetailControleLier.DP_HEURE_DEBUT_FACTION < oDetailControle.ClasseGestion.DP_HEURE_FIN_FACTION Then
                    oDetailControle.Affiche_Erreur_Fin()
                End If
            End If
        End If

        If oDetailControle.ClasseGestion.FACTION = eFaction.ApresMidi Then
            oDetailControleLier = ClasseGestion.Details_Jour(eFaction.Nuit)

            If oDetailControleLier IsNot Nothing AndAlso ClasseGestion.FLAG_FACTION_NUIT_ACTIVE AndAlso oDetailControleLier.DP_HEURE_DEBUT_FACTION < oDetailControle.ClasseGestion.DP_HEURE_FIN_FACTION Then
                oDetailControle.Affiche_Erreur_Fin()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a modal color dialog centred on screen and preset with the palette and the current box
    ''' color. OK only updates the box. The record gets the color in
    ''' f_Positionne_Donnees_Enregistrement, and f_Controle_Modification sees the difference before
    ''' then. The dialog is disposed whatever the result.
    ''' </summary>
    Private Sub Action_Ouvrir_ColorPicker()
        Dim odlg As New CalreVo.Kernel.frmColorPicker
        odlg.StartPosition = FormStartPosition.CenterScreen
        odlg.ShowInTaskbar = False
        odlg.Formulaire_Configurer(Me._oPalette, Me.txt_Couleur.BoxRoBackColor)
        If odlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.txt_Couleur.BoxRoBackColor = odlg.CouleurChoisie
        End If
        odlg.Dispose()
    End Sub

    ''' <summary>
    ''' Ticking Jour makes it exclusive. The other flags are cleared directly because the guard
    ''' makes their own handlers return without touching the flags. The Jour detail then gets its
    ''' default times and loses its pauses. Unticking Jour only clears the flag, and
    ''' Formulaire_Agencer then removes its control.
    ''' </summary>
    Private Sub chk_Jour_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Jour.CheckedChanged
        If _blnActionEnCours Then
            Exit Sub
        End If
        _blnActionEnCours = True

        If chk_Jour.Checked Then
            ' Flags change before the layout rebuild because Formulaire_Agencer decides which
            ' controls to keep from these flags.
            Me.ClasseGestion.FLAG_FACTION_APRESMIDI_ACTIVE = False
            Me.ClasseGestion.FLAG_FACTION_MATIN_ACTIVE = False
            Me.ClasseGestion.FLAG_FACTION_NUIT_ACTIVE = False

            Me.chk_ApresMidi.Checked = False
            Me.chk_Matin.Checked = False
            Me.chk_Nuit.Checked = False


            Me.ClasseGestion.FLAG_FACTION_JOUR_ACTIVE = True

            Me.ClasseGestion.Details_Jour(eFaction.Jour).DP_HEURE_DEBUT_FACTION = CONST_FACTION_JOUR_DEBUT
            Me.ClasseGestion.Details_Jour(eFaction.Jour).DP_HEURE_FIN_FACTION = CONST_FACTION_JOUR_FIN
            Me.ClasseGestion.Details_Jour(eFaction.Jour).EffacePauses()
        Else
            Me.ClasseGestion.FLAG_FACTION_JOUR_ACTIVE = False
        End If

        Me.Formulaire_Agencer()

        _blnActionEnCours = False
    End Sub


    ''' <summary>
    ''' Ticking Apres_Midi unticks Jour and leaves the other partial factions as they are. The
    ''' detail's times return to their defaults and its pauses are erased, so edits from an earlier
    ''' tick are lost. Unticking only clears the flag, and the detail object keeps its values.
    ''' </summary>
    Private Sub chk_ApresMidi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_ApresMidi.CheckedChanged
        If _blnActionEnCours Then
            Exit Sub
        End If
        _blnActionEnCours = True
        If chk_ApresMidi.Checked Then

            Me.chk_Jour.Checked = False

            Me.ClasseGestion.FLAG_FACTION_JOUR_ACTIVE = False

            Me.ClasseGestion.FLAG_FACTION_APRESMIDI_ACTIVE = True


            Me.ClasseGestion.Details_Jour(eFaction.ApresMidi).DP_HEURE_DEBUT_FACTION = CONST_FACTION_AP_DEBUT
            Me.ClasseGestion.Details_Jour(eFaction.ApresMidi).DP_HEURE_FIN_FACTION = CONST_FACTION_AP_FIN
            Me.ClasseGestion.Details_Jour(eFaction.ApresMidi).EffacePauses()


        Else
            Me.ClasseGestion.FLAG_FACTION_APRESMIDI_ACTIVE = False
        End If

        Me.Formulaire_Agencer()

        _blnActionEnCours = False
    End Sub


    ''' <summary>
    ''' Same rule for Matin: Jour is turned off, and the Matin detail is reset to its default times
    ''' without pauses.
    ''' </summary>
    Private Sub chk_Matin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Matin.CheckedChanged
        If _blnActionEnCours Then
            Exit Sub
        End If

        _blnActionEnCours = True
        If chk_Matin.Checked Then

            Me.chk_Jour.Checked = False


            Me.ClasseGestion.FLAG_FACTION_JOUR_ACTIVE = False


            Me.ClasseGestion.FLAG_FACTION_MATIN_ACTIVE = True


            Me.ClasseGestion.Details_Jour(eFaction.Matin).DP_HEURE_DEBUT_FACTION = CONST_FACTION_MATIN_DEBUT
            Me.ClasseGestion.Details_Jour(eFaction.Matin).DP_HEURE_FIN_FACTION = CONST_FACTION_MATIN_FIN
            Me.ClasseGestion.Details_Jour(eFaction.Matin).EffacePauses()

        Else
            Me.ClasseGestion.FLAG_FACTION_MATIN_ACTIVE = False
        End If

        Me.Formulaire_Agencer()

        _blnActionEnCours = False
    End Sub


    ''' <summary>
    ''' Same rule for Nuit: Jour is turned off, and the Nuit detail is reset to its default times
    ''' without pauses.
    ''' </summary>
    Private Sub chk_Nuit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Nuit.CheckedChanged
        If _blnActionEnCours Then
            Exit Sub
        End If
        _blnActionEnCours = True
        If chk_Nuit.Checked Then

            Me.chk_Jour.Checked = False


            Me.ClasseGestion.FLAG_FACTION_JOUR_ACTIVE = False


            Me.ClasseGestion.FLAG_FACTION_NUIT_ACTIVE = True


            Me.ClasseGestion.Details_Jour(eFaction.Nuit).DP_HEURE_DEBUT_FACTION = CONST_FACTION_NUIT_DEBUT
            Me.ClasseGestion.Details_Jour(eFaction.Nuit).DP_HEURE_FIN_FACTION = CONST_FACTION_NUIT_FIN
            Me.ClasseGestion.Details_Jour(eFaction.Nuit).EffacePauses()
        Else
            Me.ClasseGestion.FLAG_FACTION_NUIT_ACTIVE = False
        End If
        Me.Formulaire_Agencer()

        _blnActionEnCours = False
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Validation de la designation
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub txt_Designation_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Designation.Validated
        ' Pushes the designation into the management object as soon as the box passes validation.
        ' The record field itself is written again from the box in
        ' f_Positionne_Donnees_Enregistrement.
        If ClasseGestion IsNot Nothing AndAlso CType(ClasseGestion, claAppGestionRoot).EstCharger Then
            ClasseGestion.LIB_JOUR_TYPE = txt_Designation.BoxText
        End If

    End Sub

    Private Sub txt_Couleur_RightButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Couleur.RightButtonClick
        ' The first button of the color box opens the color picker.
        Action_Ouvrir_ColorPicker()
    End Sub

    Private Sub txt_Couleur_RightButton2Click() Handles txt_Couleur.RightButton2Click

        ' The second button gives white when no faction is worked, and otherwise the next color
        ' from Get_Couleur_Suivante. The result is only shown in the box until the record is
        ' written.
        If Not ClasseGestion.FLAG_FACTION_APRESMIDI_ACTIVE AndAlso _
       Not ClasseGestion.FLAG_FACTION_JOUR_ACTIVE AndAlso _
       Not ClasseGestion.FLAG_FACTION_MATIN_ACTIVE AndAlso _
       Not ClasseGestion.FLAG_FACTION_NUIT_ACTIVE Then
            Me.txt_Couleur.BoxRoBackColor = Color.White
        Else
            Me.txt_Couleur.BoxRoBackColor = CType(ClasseGestion, claAppGestionRoot).Get_Couleur_Suivante
        End If

    End Sub

#End Region

End Class
