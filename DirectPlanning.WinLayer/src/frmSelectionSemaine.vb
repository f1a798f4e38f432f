Imports CalreVo.Kernel

Public Class frmSelectionSemaine

#Region "VARIABLES"

    Private _oBag As claBag
    Private _intAnnee As Integer
    Private _dteDebut As Date
    Private _dteFin As Date
    Private _blnSemainesDiff As Boolean
    Private _blnSemainesDiffValide As Boolean
    ' The window icon is made once and shared by every instance, so configuring the form again
    ' creates no new icon handle.
    Private Shared _oIcone As System.Drawing.Icon

#End Region


#Region "CONSTRUCTEURS"

    ' ----------------------------------------------------------
    ' PURPOSE: Constructeur du formulaire frmSelectionSemaine.
    '
    ' NOTES:   Creates this instance.
    '
    ' INPUT:   p_obag: Contexte de l'application.
    '
    ' RETURN:  Aucun.
    ' ----------------------------------------------------------
    Public Sub New(ByRef p_obag As claBag)
        'Initialisation des paramètres
        _oBag = p_obag

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _intAnnee = Now.Year
        ' Seeding with the control's minimum marks both dates as unset for the unforced
        ' Formulaire_Initialiser calls.
        _dteDebut = dte_DateDu.MinDate
        _dteFin = dte_DateAu.MinDate
        _blnSemainesDiff = False

        ' This must run after InitializeComponent, because it writes to the controls.
        Formulaire_Initialiser(True)
        ' This runs after the initialisation and blanks the week labels that were just filled.
        ' Formulaire_Configurer fills them again before display.
        Formulaire_Localiser()

        AddHandler btn_Today.Click, AddressOf btn_Today_Click
    End Sub
#End Region


#Region "ACCESSEURS"

    ' ----------------------------------------------------------
    ' PURPOSE: Année affichée.
    '
    ' NOTES:   Accesseur en lecture/écriture de la valeur Annee.
    '
    ' INPUT:   Valeur.Entier.
    '
    ' RETURN:  Retourne l'année. Entier.
    ' ----------------------------------------------------------
    Public Property Annee() As Integer
        Set(ByVal value As Integer)
            ' Setting the same year keeps the current selection. A different year discards the
            ' selection and resets it to the whole new year.
            If _intAnnee <> value Then
                _intAnnee = value
                Formulaire_Initialiser(True)
            End If
        End Set
        Get
            Return _intAnnee
        End Get
    End Property


    ' ----------------------------------------------------------
    ' PURPOSE: Date de début
    '
    ' NOTES:   Accesseur en lecture/écriture de DateDebut
    '
    ' INPUT:   Aucune.
    '
    ' RETURN:  Retourne DateDebut. Date
    ' ----------------------------------------------------------
    Public Property DateDebut() As Date
        Set(ByVal value As Date)
            ' Only the stored date changes here. The week label shows it on the next
            ' Formulaire_Configurer call.
            _dteDebut = value
        End Set
        Get
            Return _dteDebut
        End Get
    End Property


    ' ----------------------------------------------------------
    ' PURPOSE: Date de fin
    '
    ' NOTES:   Accesseur en lecture/écriture de DateFin
    '
    ' INPUT:   Aucune.
    '
    ' RETURN:  Retourne la date de fin. Date.
    ' ----------------------------------------------------------
    Public Property DateFin() As Date
        Set(ByVal value As Date)
            _dteFin = value
        End Set
        Get
            Return _dteFin
        End Get
    End Property


    ' ----------------------------------------------------------
    ' PURPOSE: Semaines différentes de la semaine type annuelle ?
    '
    ' NOTES:   Accesseur en lecture/écriture de Semaines_Differentes
    '
    ' INPUT:   Aucune.
    '
    ' RETURN:  True si seules les semaines différentes doivent être affichées.
    '          False si toutes les semaines doivent être affichées.
    ' ----------------------------------------------------------
    Public Property Semaines_Differentes() As Boolean
        Set(ByVal value As Boolean)
            ' The checkbox reflects this value only on the next Formulaire_Initialiser call, for
            ' example through Formulaire_Configurer.
            _blnSemainesDiff = value
            _blnSemainesDiffValide = value
        End Set
        Get
            Return _blnSemainesDiff
        End Get
    End Property


    ' ----------------------------------------------------------
    ' PURPOSE: Indique si le filtrage affiche toutes les semaines prévues.
    '
    ' NOTES:   Accesseur en lecture de la propriété FiltreActif.
    '
    ' INPUT:   Aucune.
    '
    ' RETURN:  True s'il existe un filtrage actif pour l'affichage.
    ' ----------------------------------------------------------
    Public ReadOnly Property FiltreActif() As Boolean
        Get
            ' This is computed from the committed dates and the checkbox, not from dates still
            ' being edited in the boxes.
            Return f_Filtrage_Actif()
        End Get
    End Property
#End Region


#Region "REDEFINITIONS"

    ' ----------------------------------------------------------
    ' PURPOSE: Annuler la saisie si l'utilisateur appuie sur échappe (escape)
    '
    ' NOTES:   Redéfinition de la méthode OnKeyDown.
    '
    ' INPUT:   e.KeyCode.
    '
    ' RETURN:  Aucun.
    ' ----------------------------------------------------------
    Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            ' The form relies on KeyPreview being set so that Escape reaches this method whichever
            ' control has focus. Hiding keeps the instance and its state for reuse.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Hide()
        End If

    End Sub


#End Region


#Region "PROCEDURES"

    ' ----------------------------------------------------------
    ' PURPOSE: Procédure permettant la configuration du formulaire avant l'affichage.
    '
    ' INPUT:   Aucune.
    '
    ' RETURN:  Aucun.
    ' ----------------------------------------------------------
    Public Sub Formulaire_Configurer()
        'Initialisation des limites
        Formulaire_Initialiser()

        'Affichage des dates choisies
        lbl_DateDu.Text = f_Numero_Semaine(_dteDebut)
        lbl_DateAu.Text = f_Numero_Semaine(_dteFin)

        'Icône
        If _oIcone Is Nothing Then _oIcone = System.Drawing.Icon.FromHandle(My.Resources.Images.cal_calendrier16.GetHicon)
        Me.Icon = _oIcone
    End Sub


    ' ----------------------------------------------------------
    ' PURPOSE: Procédure de localisation du formulaire
    '
    ' INPUT:   Aucune.
    '
    ' RETURN:  Aucun.
    ' ----------------------------------------------------------
    Private Sub Formulaire_Localiser()
        Me.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3139", "Sélection des semaines")

        lbl_DateAu.Text = String.Empty
        lbl_DateDu.Text = String.Empty
        lbl_Titre.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3140", "Afficher les semaines suivantes :")

        dte_DateAu.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3141", "Au :")
        dte_DateDu.LabelText = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3142", "Du :")

        chk_SemainesDiff.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3143", "Voir uniquement les semaines aux horaires différents de ceux de la semaine type annuelle (hors jours fériés).")

        btn_OK.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#1026", "OK")
        btn_Annuler.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#0681", "Annuler")
        btn_Today.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3183", "A partir d’aujourd’hui")
        btn_Year.Text = _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#3184", "L’année entière")
    End Sub


    ' ----------------------------------------------------------
    ' PURPOSE: Procédure d'initialisation du formulaire.
    '
    ' INPUT:   p_Forcer [O] --> Réinitialise les dates sélectionnées.
    '                   [N] --> Ne les réinitialise que si elles sont à la date minimale.
    '
    ' RETURN:  Aucun.
    ' ----------------------------------------------------------
    Private Sub Formulaire_Initialiser(Optional ByVal p_Forcer As Boolean = False)
        'Initialisation des dates limites
        dte_DateDu.MinDate = DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee)
        ' The allowed range runs from the Monday of this year's week 1 to the day before next
        ' year's week 1. It can therefore start in the previous December.
        dte_DateDu.MaxDate = DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee + 1).AddDays(-1)
        dte_DateAu.MinDate = DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee)
        dte_DateAu.MaxDate = DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee + 1).AddDays(-1)

        'Initialisation des dates si la forme doit être remise entièrement à zéro
        If _dteDebut = dte_DateDu.MinDate Or p_Forcer Then
            dte_DateDu.BoxDate = DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee)
            _dteDebut = dte_DateDu.BoxDate
        End If
        If _dteFin = dte_DateAu.MinDate Or p_Forcer Then
            dte_DateAu.BoxDate = DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee + 1).AddDays(-1)
            _dteFin = dte_DateAu.BoxDate
        End If

        'Affichage des données de sélection
        chk_SemainesDiff.Checked = _blnSemainesDiff

        'Affichage des semaines sélectionnées
        lbl_DateDu.Text = f_Numero_Semaine(_dteDebut)
        lbl_DateAu.Text = f_Numero_Semaine(_dteFin)

        'Affichage du bouton A partir d'aujourd'hui
        btn_Today.Visible = (_intAnnee = Now.Year)
    End Sub
#End Region

#Region "HANDLERS"

    ' ----------------------------------------------------------
    ' PURPOSE: OK
    '
    ' NOTES:   Gestionnaire de l'événement Click de btn_OK
    '
    ' INPUT:   sender
    '           e
    '
    ' RETURN:  Aucun.
    ' ----------------------------------------------------------
    Private Sub btn_OK_Click(sender As System.Object, e As System.EventArgs) Handles btn_OK.Click
        ' The dates are committed before the result is set. The closing path only restores the
        ' boxes on Cancel, so OK keeps the new range.
        f_Enregistre_Selection()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub


    ' ----------------------------------------------------------
    ' PURPOSE: Annuler
    '
    ' NOTES:   Gestionnaire de l'événement Click de btn_Annuler
    '
    ' INPUT:   sender
    '           e
    '
    ' RETURN:  Aucun.
    ' ----------------------------------------------------------
    Private Sub btn_Annuler_Click(sender As System.Object, e As System.EventArgs) Handles btn_Annuler.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub


    ' ----------------------------------------------------------
    ' PURPOSE: Fermeture du formulaire
    '
    ' NOTES:   Redéfinition de la méthode OnFormClosing
    '
    ' INPUT:   e
    '
    ' RETURN:  Aucun
    ' ----------------------------------------------------------
    Protected Overrides Sub OnFormClosing(e As System.Windows.Forms.FormClosingEventArgs)
        ' On Cancel the boxes go back to the last committed dates, so reopening the dialog shows
        ' the range that was actually applied.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            f_Annuler()
        End If

        MyBase.OnFormClosing(e)
    End Sub


    ' ----------------------------------------------------------
    ' PURPOSE: Gestionnaire de l'événement Validated de la case de date du.
    '
    ' NOTES:   Valide la semaine de début.
    '
    ' INPUT:   sender
    '           e
    '
    ' RETURN:  Aucun.
    ' ----------------------------------------------------------
    Private Sub dte_DateDu_Validated(sender As System.Object, e As System.EventArgs) Handles dte_DateDu.Validated
        Dim dteDebut As Date = f_Valide_DateDebut(dte_DateDu.BoxDate)
        ' The box is written back so that it shows the Monday the date was snapped to. The stored
        ' start is not touched until OK.
        dte_DateDu.BoxDate = dteDebut
        lbl_DateDu.Text = f_Numero_Semaine(dteDebut)
    End Sub


    ' ----------------------------------------------------------
    ' PURPOSE: Gestionnaire de l'événement Validated de la case de date au.
    '
    ' NOTES:   Valide la semaine de fin.
    '
    ' INPUT:   sender
    '           e
    '
    ' RETURN:  Aucun.
    ' ----------------------------------------------------------
    Private Sub dte_DateAu_Validated(sender As System.Object, e As System.EventArgs) Handles dte_DateAu.Validated
        Dim dteFin As Date = f_valide_DateFin(dte_DateAu.BoxDate)
        ' The box shows the Sunday ending the chosen week, or the committed end if the entry was
        ' out of range.
        dte_DateAu.BoxDate = dteFin
        lbl_DateAu.Text = f_Numero_Semaine(dteFin)
    End Sub


    ' ----------------------------------------------------------
    ' PURPOSE: Gestionnaire de l'événement CheckedChanged du contrôle chk_SemainesDiff
    '
    ' NOTES:   Sauvegarde la case cochée.
    '
    ' INPUT:   sender
    '           e
    '
    ' RETURN: Aucun
    ' ----------------------------------------------------------
    Private Sub chk_SemainesDiff_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chk_SemainesDiff.CheckedChanged
        ' This keeps the field in step with the checkbox immediately, not only on OK.
        _blnSemainesDiff = chk_SemainesDiff.Checked
    End Sub


    ' ----------------------------------------------------------
    ' PURPOSE: Gestionnaire de l'événement Click du bouton L’année entière
    '
    ' INPUT:   sender
    '           e
    '
    ' RETURN:  Aucun.
    ' ----------------------------------------------------------
    Private Sub btn_Year_Click(sender As System.Object, e As System.EventArgs) Handles btn_Year.Click
        'Réinitialisation des dates
        _dteDebut = DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee)
        ' The stored dates are updated here and not only the boxes. A later Cancel therefore
        ' restores the whole-year range, not the earlier selection.
        dte_DateDu.BoxDate = _dteDebut

        _dteFin = DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee + 1).AddDays(-1)
        dte_DateAu.BoxDate = _dteFin

        lbl_DateDu.Text = f_Numero_Semaine(_dteDebut)
        lbl_DateAu.Text = f_Numero_Semaine(_dteFin)
    End Sub


#End Region


#Region "FONCTIONS"

    ' ----------------------------------------------------------
    ' PURPOSE: Annule les dates sélectionnées
    '
    ' INPUT:   Aucune.
    '
    ' RETURN:  Aucun.
    ' ----------------------------------------------------------
    Private Sub f_Annuler()
        'Annule les modifications effectuées
        dte_DateDu.BoxDate = _dteDebut
        dte_DateAu.BoxDate = _dteFin
        chk_SemainesDiff.Checked = _blnSemainesDiffValide
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub


    ' ----------------------------------------------------------
    ' PURPOSE: Enregistre les dates sélectionnées.
    '
    ' INPUT:   Aucune.
    '
    ' RETURN: Aucun
    ' ----------------------------------------------------------
    Private Sub f_Enregistre_Selection()
        ' This is the only place where dates typed in the boxes become the committed selection.
        _dteDebut = dte_DateDu.BoxDate
        _dteFin = dte_DateAu.BoxDate
        _blnSemainesDiffValide = chk_SemainesDiff.Checked
    End Sub


    ' ----------------------------------------------------------
    ' PURPOSE: Indique si le filtrage affiche toutes les semaines prévues.
    '
    ' NOTES:   Renvoie True s'il existe un filtrage actif au niveau de la date de début, de fin
    '          ou de semaines différentes affichées.
    '
    ' INPUT:   Aucune.
    '
    ' RETURN:  Renvoie True si un filtre est actif sur les dates demandées.
    ' ----------------------------------------------------------
    Private Function f_Filtrage_Actif() As Boolean
        ' No filter is active only when the range is exactly the whole year and the checkbox is
        ' clear.
        If _dteDebut <> DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee) Then
            Return True
        ElseIf _dteFin <> DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee + 1).AddDays(-1) Then
            Return True
        ElseIf chk_SemainesDiff.Checked Then
            Return True
        Else
            Return False
        End If
    End Function


    ' ----------------------------------------------------------
    ' PURPOSE: Renvoie une valeur valide pour le premier jour de la semaine de début.
    '
    ' NOTES:   0) Utilise DateTimeTools.GetFirstDayOfWeek pour obtenir le premier jour
    '             de la semaine
    '          1) Si la date renvoyée est antérieure à la première semaine de l'année,
    '             la date de début actuelle est conservée.
    '          2) Si la date renvoyée est dans l'année suivante,
    '             la date de début actuelle est conservée.
    '
    ' INPUT:   p_Date: Date à valider
    '
    ' RETURN:  Date validée
    ' ----------------------------------------------------------
    Private Function f_Valide_DateDebut(ByVal p_Date As Date) As Date
        f_Valide_DateDebut = DateTimeTools.GetFirstDayOfWeek(p_Date)
        ' An out-of-range start is not clamped to the nearest bound. The last committed start is
        ' kept instead. That value changes only on OK, on "whole year" or on reinitialisation, not
        ' on each edit.
        If f_Valide_DateDebut < DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee) Then f_Valide_DateDebut = _dteDebut
        If f_Valide_DateDebut >= DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee + 1) Then f_Valide_DateDebut = _dteDebut
    End Function


    ' ----------------------------------------------------------
    ' PURPOSE: Valide le dernier jour de la semaine de fin.
    '
    ' NOTES:   0) Utilise DateTimeTools.GetFirstDayOfWeek + 6 pour obtenir le dernier
    '             jour de la semaine.
    '          1) Si la date renvoyée est antérieure à la fin de la première semaine de l'année,
    '             la date de fin actuelle est conservée.
    '          2) Si la date renvoyée est dans l'année suivante,
    '             la date de fin actuelle est conservée.
    '
    ' INPUT:   p_Date: Date à vérifier. Date.  
    '
    ' RETURN:  Date validée.
    ' ----------------------------------------------------------
    Private Function f_valide_DateFin(ByVal p_Date As Date) As Date
        'Récupération du lundi de la semaine
        f_valide_DateFin = DateTimeTools.GetFirstDayOfWeek(p_Date)

        'Ajout de 6 jours pour obtenir le dimanche
        f_valide_DateFin = f_valide_DateFin.AddDays(6)

        'Validation de la date
        If f_valide_DateFin < DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee).AddDays(6) Then f_valide_DateFin = _dteFin
        ' The end is always a Sunday, so the latest accepted end is the Sunday just before the
        ' next year's first week. For example, if that week starts on a Monday X, X-1 passes and
        ' X+6 falls back to the committed end.
        If f_valide_DateFin >= DateTimeTools.GetFirstDayOfFirstWeek(_intAnnee + 1) Then f_valide_DateFin = _dteFin

    End Function


    ' ----------------------------------------------------------
    ' PURPOSE: Renvoie le numéro de semaine d'une date donnée.
    '
    ' INPUT:   p_Date: Date de la semaine
    '
    ' RETURN:  Chaîne de caractère contenant le numéro de semaine.
    ' ----------------------------------------------------------
    Private Function f_Numero_Semaine(ByVal p_Date As Date) As String
        ' The week rule is "first four-day week", with weeks starting on Monday, so week 1 is the
        ' first Monday-based week that has at least four days in the new year. Days at the very
        ' end of December can fall in that week, which is why the range boundaries below come from
        ' GetFirstDayOfFirstWeek and not from the first of January.
        Dim intNumero As Integer = Application.CurrentCulture.Calendar.GetWeekOfYear(p_Date, Globalization.CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)

        ' A week numbered 53 is displayed as "01" only when it is in fact the next year's week 1.
        If intNumero = 53 AndAlso p_Date >= DateTimeTools.GetFirstDayOfFirstWeek(p_Date.Year + 1) Then intNumero = 1

        Return _oBag.Local.GetText(CInt(My.Resources.ID_RES), "_#2946", "Sem. %1", _
                                   New String() {intNumero.ToString("00")})

    End Function
#End Region


End Class
