''' <summary>
''' Shows a warning dialog before one or several tasks are moved to another machine. It lists only
''' the warnings the caller flags and lets the user choose how imposed durations are handled. The
''' caller builds the form, then calls Formulaire_Configurer with the flag array before showing it.
''' That call rebuilds the seven localized messages, the option set and the preset results, then
''' creates one panel per flagged warning and resizes the form. Radio-button changes go to
''' Action_ClickOption, which records the answer in Resultats and the chosen option number. The OK
''' buttons write that number to the registry key that Formulaire_Configurer reads as the next
''' default.
''' </summary>
Public Class frmAvertissementTache

#Region "Variables et Propriétés"

    Private _oBag As claBag
    Private _tabMessage As New List(Of String)
    Private _tabMessageOptions As New List(Of claMessageOption)
    Private _oPlanning As AppLayer.ClaAppPlanning
    ''' <summary>
    ''' Maps a zero-based warning index to the answer given for it. Index 6 is preset to No on each
    ''' configuration and is overwritten whenever one of its radio buttons becomes checked.
    ''' </summary>
    Private _oResultats As New SortedList(Of Integer, DialogResult)

    ''' <summary>Dernier choix réalisé concernant les messages à option</summary>
    ''' <remarks></remarks>
    Private _intLastOption As Integer

    ''' <summary>
    ''' Read after the dialog closes. Only the option warning (index 6) ever gets an entry, so plain
    ''' information warnings never appear here.
    ''' </summary>
    Public ReadOnly Property Resultats() As SortedList(Of Integer, DialogResult)
        Get
            Return _oResultats
        End Get
    End Property

#End Region

#Region "Constructeur"
    ''' <summary>
    ''' Texts are localized right after InitializeComponent so the designer controls already exist.
    ''' The ByRef parameters are only read and stored.
    ''' </summary>
    Public Sub New(ByRef p_oBag As claBag, ByRef p_oPlanning As AppLayer.ClaAppPlanning)

        Me.InitializeComponent()

        _oBag = p_oBag
        _oPlanning = p_oPlanning

        Formulaire_Localiser()

        ' This is the result for any close not made through the three buttons, such as Escape,
        ' because only the buttons overwrite it.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
#End Region

#Region "Configurer le formulaire"
    ''' <summary>
    ''' p_tabAvertissement holds one flag per warning, where position x matches _tabMessage(x). It
    ''' must have at most seven entries because only seven messages exist. A Nothing array leaves
    ''' the list empty and keeps the current form height.
    ''' </summary>
    Public Sub Formulaire_Configurer(ByVal p_blnMulti As Boolean, _
                                     ByRef p_tabAvertissement() As Boolean)

        Dim x As Integer
        Dim intHauteurMessage As Integer
        ' This is the height outside the three panels (borders, title bar, spacing), measured
        ' before any panel is added. The final height is rebuilt from it.
        Dim intHauteurBordure As Integer

        '------------------------------------------------------------------------------------------------------------------------------------------
        'Calcul de la hauteur de la partie invariable du formulaire
        '------------------------------------------------------------------------------------------------------------------------------------------
        intHauteurBordure = Me.Height - pnl_Bas.Height - pnl_Haut.Height - flp_Avertissements.Height

        '------------------------------------------------------------------------------------------------------------------------------------------
        'Gestion des avertissements
        '------------------------------------------------------------------------------------------------------------------------------------------
        'Vider le tableau
        flp_Avertissements.Controls.Clear()
        ' Clearing everything lets repeated calls rebuild from scratch. Without clearing
        ' _oResultats, the later Add(6, ...) would throw on a duplicate key.
        _oResultats.Clear()
        'Vider la liste
        _tabMessage.Clear()
        _tabMessageOptions.Clear()

        'Configuration de l'option par defaut
        Dim intDefaulOption As Integer = _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Tache, eSousChapitreSysRegistre_General.Standard, eCleSysRegistre_Taches.DefautAvertissement)
        ' Seeds the value saved on OK, so it stays unchanged if no radio button is ever checked.
        _intLastOption = intDefaulOption

        'Déplacer d'une tâche
        If p_blnMulti = False Then
            'Avertissement 1
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2045", "Vous déplacez une tâche vers une machine NON compatible. Les durées de réglage et de passage courantes seront conservées."))
            'Avertissement 2
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2046", "Vous déplacez une tâche vers une machine sans unité d'œuvre. Cette action va entrainer la perte de la quantité éventuellement saisie sur la tâche."))
            'Avertissement 3
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2047", "Vous déplacez une tâche vers une machine sans unité d'œuvre. Cette action va entrainer la perte de l'opération sur la tâche."))
            'Avertissement 4
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2048", "Vous déplacez une tâche vers une machine ayant une unité d'œuvre différente de celle de la machine courante. Les quantités seront conservées, mais assurez-vous de la cohérence de cette action."))
            'Avertissement 5
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2049", "Cette action va provoquer un changement de %1 pour la tâche déplacée.", _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Tache, eSousChapitreSysRegistre_General.DistribuerTache, eCleSysRegistre_Ressource.ClePrincipale)))
            'Avertissement 6
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2050", "Vous déplacez une tâche déjà commencée (état d'avancement > 0%)."))
            'Avertissement 7 - Message à options
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2051", "Vous déplacez une tâche vers une machine compatible. Les durées non imposées seront recalculées automatiquement. Concernant les durées éventuellement imposées, voulez-vous :"))
            Dim oMsgOpt As New claMessageOption
            ' Message is the zero-based index of the seventh text in _tabMessage. The display loop
            ' uses it to link this option set to its warning.
            oMsgOpt.Message = 6
            oMsgOpt.Ordre = 3
            oMsgOpt.AddOption(_oBag.Local.GetText(My.Resources.ID_RES, "_#2052", "Ne pas conserver ces durées imposées et les déterminer automatiquement."), Windows.Forms.DialogResult.Yes)
            oMsgOpt.AddOption(_oBag.Local.GetText(My.Resources.ID_RES, "_#2053", "Conserver ces durées imposées."), Windows.Forms.DialogResult.No)
            oMsgOpt.Option_Defaut = intDefaulOption
            _tabMessageOptions.Add(oMsgOpt)
            ' Preset answer for index 6. It remains when no radio button gets checked, for example
            ' when the stored default is neither 1 nor 2.
            _oResultats.Add(6, Windows.Forms.DialogResult.No)
            'Afficher le bouton "OK et modifier la tâche"
            btn_OK_Modif.Visible = True

            'Déplacer plusieurs tâches
        Else
            'Avertissement 1
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2054", "Vous déplacez au moins une tâche sur une machine NON compatible. Les durées de réglage et de passage courantes seront conservées."))
            'Avertissement 2
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2055", "Vous déplacez au moins une tâche vers une machine sans unité d'œuvre. Cette action va entrainer la perte des quantités éventuellement saisies sur les tâches concernées."))
            'Avertissement 3
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2056", "Vous déplacez au moins une tâche vers une machine sans unité d'œuvre. Cette action va entrainer la perte de l'opération sur les tâches concernées."))
            'Avertissement 4
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2057", "Vous déplacez au moins une tâche sur une machine ayant une unité d'œuvre différente de celle de la machine courante. Les quantités seront conservées, mais assurez-vous de la cohérence de cette action."))
            'Avertissement 5
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2058", "Cette action va provoquer un changement de %1 pour au moins une des tâches déplacées.", _oPlanning.SysRegistre.Get_Valeur_Registre(eChapitreSysRegistre.Tache, eSousChapitreSysRegistre_General.DistribuerTache, eCleSysRegistre_Ressource.ClePrincipale)))
            'Avertissement 6
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2059", "Vous déplacez au moins une tâche déjà commencée (état d'avancement > 0%)."))
            'Avertissement 7 - Message à options
            _tabMessage.Add(_oBag.Local.GetText(My.Resources.ID_RES, "_#2060", "Vous déplacez au moins une tâche vers une machine compatible. Les durées non imposées seront recalculées automatiquement. Concernant les durées éventuellement imposées, voulez-vous :"))
            ' Same option set as in single-task mode, built with the same texts and defaults, so
            ' only the warning wording differs between the two modes.
            Dim oMsgOpt As New claMessageOption
            oMsgOpt.Message = 6
            oMsgOpt.Ordre = 3
            oMsgOpt.AddOption(_oBag.Local.GetText(My.Resources.ID_RES, "_#2052", "Ne pas conserver ces durées imposées et les déterminer automatiquement."), Windows.Forms.DialogResult.Yes)
            oMsgOpt.AddOption(_oBag.Local.GetText(My.Resources.ID_RES, "_#2053", "Conserver ces durées imposées."), Windows.Forms.DialogResult.No)
            oMsgOpt.Option_Defaut = intDefaulOption
            _tabMessageOptions.Add(oMsgOpt)
            _oResultats.Add(6, Windows.Forms.DialogResult.No)
            'Masquer le bouton "OK et modifier la tâche"
            btn_OK_Modif.Visible = False
        End If

        If p_tabAvertissement IsNot Nothing Then
            'Afficher tous les messages nécessaires
            For x = 0 To p_tabAvertissement.Length - 1
                'Par defaut, pas de bouton radio
                Dim p As Panel = Nothing
                If p_tabAvertissement(x) = True Then
                    'Déterminer le message à option
                    For Each oItem In _tabMessageOptions
                        ' Only one option set exists, for index 6. So this builds the option panel
                        ' for that warning only and leaves p as Nothing for every other warning.
                        If oItem.Message = x Then
                            p = New Panel()
                            p.Name = "pnlAvertissement_" & x
                            p.Width = flp_Avertissements.Width - 10
                            p.Height = 40
                            p.BackColor = Color.LightBlue

                            Dim pc As New PictureBox
                            pc.Name = "picAvertissement_opt" & x
                            p.Controls.Add(pc)
                            pc.BackgroundImage = My.Resources.Images.Help16
                            pc.Top = 5
                            pc.Width = 16
                            pc.Height = 16
                            pc.Left = 5

                            Dim lb As New Label
                            lb.Name = "lblAvertissement_opt" & x
                            p.Controls.Add(lb)
                            lb.Text = _tabMessage(x)
                            lb.AutoSize = False
                            lb.Top = 5
                            lb.Height = 35
                            lb.Left = pc.Left + pc.Width + 5
                            lb.Width = p.Width - lb.Left

                            'Ajout des options
                            For i As Integer = 0 To oItem.Nb_Options - 1
                                Dim rb As New RadioButton
                                rb.Name = "pnlAvertissement_" & x & "_Opt_" & i
                                p.Controls.Add(rb)
                                rb.Text = oItem(i).strMessage
                                rb.AutoSize = False
                                rb.Height = 20
                                rb.Width = p.Width - 10
                                rb.Left = lb.Left
                                ' Each radio button is placed at the panel's current bottom and
                                ' then grows the panel by its height. With two options the panel
                                ' grows from 40 to 60 to 80, then to 85 after the final 5.
                                rb.Top = p.Height
                                p.Height += rb.Height
                                rb.Visible = True
                                ' The tag carries the option item that Action_ClickOption later
                                ' casts to read the message number and the return value.
                                rb.Tag = oItem(i)
                                ' The handler is attached before Checked is set below. Checking
                                ' the default therefore runs Action_ClickOption at once and
                                ' records that default in Resultats and _intLastOption.
                                AddHandler rb.CheckedChanged, AddressOf Action_ClickOption

                                ' Option_Defaut is one-based. A default of 1 checks the first
                                ' option (Yes), and 2 checks the second (No).
                                If i + 1 = oItem.Option_Defaut Then
                                    'Cliquer sur l'option par défaut
                                    rb.Checked = True
                                End If
                            Next
                            p.Height += 5
                        End If
                    Next

                    ' No option set matched this index, so a plain panel with an information icon
                    ' and a label is built instead.
                    If p Is Nothing Then
                        'Panel principal
                        p = New Panel()
                        p.Name = "pnlAvertissement_" & x
                        p.Width = flp_Avertissements.Width - 10
                        p.Height = 40
                        p.BackColor = Color.LightBlue
                        Dim pc As New PictureBox
                        pc.Name = "picAvertissement_" & x
                        p.Controls.Add(pc)
                        pc.BackgroundImage = My.Resources.Images.Information16
                        pc.Top = 5
                        pc.Width = 16
                        pc.Height = 16
                        pc.Left = 5

                        Dim lb As New Label
                        lb.Name = "lblAvertissement_" & x
                        p.Controls.Add(lb)
                        lb.Text = _tabMessage(x)
                        lb.AutoSize = False
                        lb.Top = 5
                        lb.Height = 35
                        lb.Left = pc.Left + pc.Width + 5
                        lb.Width = flp_Avertissements.Width - lb.Left
                    End If

                    'Affecter le nouveau panel
                    intHauteurMessage += p.Height + p.Margin.Top + p.Margin.Bottom
                    ' Each panel's height and its top and bottom margins are added up, so the form
                    ' can be sized to fit all the stacked panels.
                    flp_Avertissements.Controls.Add(p)
                End If
            Next

            ' The form height is rebuilt as the fixed parts plus the summed message panels,
            ' replacing the designer height of the list area.
            Me.Height = pnl_Haut.Height + intHauteurMessage + pnl_Bas.Height + intHauteurBordure
        End If
    End Sub

    ''' <summary>
    ''' Called only from the constructor. Each GetText call passes a resource key and the French
    ''' fallback text.
    ''' </summary>
    Private Sub Formulaire_Localiser()
        'Titre
        lbl_Titre.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2061", "Attention : merci de confirmer votre action après avoir pris connaissance des avertissements suivants :")

        'Boutons
        btn_Oui.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1026", "OK")
        btn_Non.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#0681", "Annuler")
        btn_OK_Modif.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2942", "OK et modifier la tâche")
        Me.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#2062", "Avertissements")
    End Sub
#End Region

#Region "Action"
    ''' <summary>
    ''' Runs for both the newly checked button and the one being unchecked. Only the checked one is
    ''' recorded.
    ''' </summary>
    Private Sub Action_ClickOption(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim rb As RadioButton = CType(sender, System.Windows.Forms.RadioButton)

        If rb.Checked = True AndAlso rb.Tag IsNot Nothing Then
            ' The tag set when the button was built is read here as an sOptionsAvert to get the
            ' message number and the answer.
            Dim oOptions As sOptionsAvert = CType(rb.Tag, sOptionsAvert)
            'enregistrer le choix de l'utilisateur
            If _oResultats.ContainsKey(oOptions.intNumMessage) = False Then
                ' The key is added if absent and overwritten otherwise, so repeated clicks keep
                ' one entry per message.
                _oResultats.Add(oOptions.intNumMessage, oOptions.dlgRetour)
            Else
                _oResultats(oOptions.intNumMessage) = oOptions.dlgRetour
            End If
            ' The option number comes from the control name's suffix. For
            ' pnlAvertissement_6_Opt_1, the text after the last underscore is 1, so _intLastOption
            ' becomes 2.
            Dim pos As Integer = rb.Name.LastIndexOf("_")
            _intLastOption = Integer.Parse(rb.Name.Substring(pos + 1, rb.Name.Length - 1 - pos)) + 1
        End If
    End Sub

    Private Sub btn_Non_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Non.Click
        ' No marks an explicit refusal. The chosen option is not saved to the registry.
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub btn_Oui_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Oui.Click
        ' Yes confirms the move. The chosen option number is saved so the next configuration
        ' checks it by default.
        Me.DialogResult = Windows.Forms.DialogResult.Yes

        'Enregistrer la dernière option utilisé
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Tache, eSousChapitreSysRegistre_General.Standard, eCleSysRegistre_Taches.DefautAvertissement, _intLastOption)

        Me.Close()
    End Sub

    Private Sub frmAvertissementTache_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Closing here leaves DialogResult at Cancel, as set in the constructor, and saves
        ' nothing.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub btn_OK_Modif_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK_Modif.Click
        ' OK distinguishes this choice from the plain Yes of btn_Oui. The button is visible only
        ' when a single task is moved, and it saves the chosen option the same way.
        Me.DialogResult = Windows.Forms.DialogResult.OK

        'Enregistrer la dernière option utilisé
        _oPlanning.SysRegistre.Set_Valeur_Registre(eChapitreSysRegistre.Tache, eSousChapitreSysRegistre_General.Standard, eCleSysRegistre_Taches.DefautAvertissement, _intLastOption)
        Me.Close()
    End Sub

#End Region

End Class
