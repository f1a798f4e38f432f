Imports System.ComponentModel
Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Boîte de saisie d'une date, d'une date et heure, ou d'une heure (BoxDataType). La date est
''' bornée par MinDate et MaxDate ; une boîte vide tient la date nulle (IsNullDate), et BoxDate
''' vaut alors MinDate. Un bouton ouvre le calendrier (VSPickerCalendar), un autre
''' (TimeBtnVisible) propose les heures de Creneau en Creneau minutes. Une heure seule garde la
''' date de BoxDate (MinDate pour une boîte vide). DateChanged suit chaque changement de BoxDate.
''' </summary>
Public Class VSDateTimeBox
    Inherits VSBaseBox

#Region "Déclarations"

    ''' <summary>
    ''' Heure saisie : "8", "8:30", "8h30", "08.30", "830", "0830".
    ''' </summary>
    Private Shared ReadOnly _oRegexHeure As New Regex("^\s*(\d{1,2})\s*(?:[:hH.]\s*(\d{0,2}))?\s*$")
    Private Shared ReadOnly _oRegexHeureChiffres As New Regex("^\s*(\d{1,2})(\d{2})\s*$")
    ''' <summary>
    ''' Date saisie en chiffres seuls : "25", "2512", "251224", "25122024".
    ''' </summary>
    Private Shared ReadOnly _tabFormatsChiffres() As String = {"ddMMyyyy", "ddMMyy", "ddMM", "dd", "d"}

    Private _eDataType As eDateTimeBoxDataType = eDateTimeBoxDataType.Date
    Private _dteDate As Date = Date.Today
    Private _blnNullDate As Boolean = True
    Private _blnTimeBtnVisible As Boolean = False
    Private _blnDayNameVisible As Boolean = False
    Private WithEvents _oMenuHeures As ContextMenuStrip

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        _oMenuHeures = New ContextMenuStrip
        Me.f_Afficher_Boutons()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then _oMenuHeures.Dispose()
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region "Messages"

    ' Textes partagés par toutes les boîtes de date ; claWinMain les traduit au démarrage.
    <Browsable(False)> Public Shared Property Msg_IncorrectValue As String = "Date incorrecte."

    ''' <summary>
    ''' %1 et %2 y prennent MinDate et MaxDate.
    ''' </summary>
    <Browsable(False)> Public Shared Property Msg_MinMax As String = "La date doit être comprise entre le %1 et le %2."

#End Region

#Region "Propriétés"

    <Category("Données"), DefaultValue(GetType(eDateTimeBoxDataType), "Date"), Description("Partie de la date saisie.")> _
    Public Property BoxDataType() As eDateTimeBoxDataType
        Get
            Return _eDataType
        End Get
        Set(ByVal Value As eDateTimeBoxDataType)
            _eDataType = Value
            Me.f_Afficher_Boutons()
            Me.f_Afficher_Date()
        End Set
    End Property

    ''' <summary>
    ''' Date de la boîte ; MinDate quand elle est nulle. Affecter Nothing, ou une date avant
    ''' MinDate (la date « sans contrainte » 31/12/1899 du programme), la rend nulle.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property BoxDate() As Date
        Get
            If _blnNullDate Then Return Me.MinDate
            Return _dteDate
        End Get
        Set(ByVal Value As Date)
            If Value < Me.MinDate Then
                Me.SetNullDate()
            Else
                Me.f_Changer_Date(Value, False)
            End If
        End Set
    End Property

    <Category("Données"), Description("Plus petite date acceptée.")> _
    Public Property MinDate As Date = New Date(1900, 1, 1)

    <Category("Données"), Description("Plus grande date acceptée.")> _
    Public Property MaxDate As Date = New Date(9998, 12, 31)

    ''' <summary>
    ''' Pas, en minutes, des heures proposées par le bouton heure.
    ''' </summary>
    <Category("Données"), DefaultValue(GetType(Short), "30"), Description("Pas en minutes des heures proposées.")> _
    Public Property Creneau As Short = 30

    <Category("Boutons"), DefaultValue(False), Description("Indique si le bouton de choix de l'heure est visible.")> _
    Public Property TimeBtnVisible() As Boolean
        Get
            Return _blnTimeBtnVisible
        End Get
        Set(ByVal Value As Boolean)
            _blnTimeBtnVisible = Value
            Me.f_Afficher_Boutons()
        End Set
    End Property

    <Category("Box"), DefaultValue(False), Description("Indique si le nom du jour suit la boite.")> _
    Public Property DayNameVisible() As Boolean
        Get
            Return _blnDayNameVisible
        End Get
        Set(ByVal Value As Boolean)
            _blnDayNameVisible = Value
            Me.PerformLayout()
        End Set
    End Property

    <Category("Boutons"), DefaultValue(False), Description("Indique si le calendrier montre les numéros de semaine.")> _
    Public Property CalShowWeekNumbers As Boolean = False

#End Region

#Region "Méthodes Publiques"

    Public Function IsNullDate() As Boolean
        Return _blnNullDate
    End Function

    ''' <summary>
    ''' Vide la boîte (date nulle).
    ''' </summary>
    Public Sub SetNullDate()
        Dim w_blnChange As Boolean = Not _blnNullDate
        _blnNullDate = True
        Me.f_Afficher_Date()
        If w_blnChange Then Me.OnDateChanged(EventArgs.Empty)
    End Sub

#End Region

#Region "Evènements"

    ''' <summary>
    ''' Levé à chaque changement de BoxDate, par code ou par saisie.
    ''' </summary>
    Public Event DateChanged As EventHandler

    Protected Overridable Sub OnDateChanged(ByVal e As EventArgs)
        RaiseEvent DateChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Une date acceptée par le formulaire devient BoxDate.
    ''' </summary>
    Protected Overrides Sub OnValidatingValue(ByVal e As VSCancelEventArgs)
        MyBase.OnValidatingValue(e)
        If e.Cancel Then Exit Sub
        If e.Value Is Nothing Then
            Me.SetNullDate()
        Else
            Me.f_Changer_Date(CDate(e.Value), True)
        End If
    End Sub

#End Region

#Region "Formats"

    Private Function f_Format() As String
        Dim w_strDate As String = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        Select Case _eDataType
            Case eDateTimeBoxDataType.Heure : Return "HH:mm"
            Case eDateTimeBoxDataType.DateHeure : Return w_strDate & " HH:mm"
        End Select
        Return w_strDate
    End Function

    Private Sub f_Afficher_Date()
        If _blnNullDate Then
            Me.BoxText = ""
        Else
            Me.BoxText = _dteDate.ToString(f_Format, CultureInfo.CurrentCulture)
        End If
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' Enregistre une date ; p_blnSaisie indique qu'elle vient de la boîte (le texte est déjà en
    ''' forme). DateChanged est levé si la date change.
    ''' </summary>
    Private Sub f_Changer_Date(ByVal p_dteDate As Date, ByVal p_blnSaisie As Boolean)
        Dim w_blnChange As Boolean = _blnNullDate OrElse p_dteDate <> _dteDate
        _dteDate = p_dteDate
        _blnNullDate = False
        If Not p_blnSaisie Then Me.f_Afficher_Date() Else Me.Invalidate()
        If w_blnChange Then Me.OnDateChanged(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Date de base d'une heure saisie : celle de BoxDate.
    ''' </summary>
    Private Function f_Jour_De_Base() As Date
        Return Me.BoxDate.Date
    End Function

#End Region

#Region "Lecture de la saisie"

    ''' <summary>
    ''' Lit une heure ("8", "8:30", "8h30", "830") sur le jour de BoxDate.
    ''' </summary>
    Private Function f_Lire_Heure(ByVal p_strTexte As String, ByRef p_dteDate As Date) As Boolean
        Dim w_Match As Match = _oRegexHeureChiffres.Match(p_strTexte)
        If Not w_Match.Success Then w_Match = _oRegexHeure.Match(p_strTexte)
        If Not w_Match.Success Then Return False
        Dim w_intHeures As Integer = CInt(w_Match.Groups(1).Value)
        Dim w_intMinutes As Integer = 0
        If w_Match.Groups(2).Value.Length > 0 Then w_intMinutes = CInt(w_Match.Groups(2).Value)
        If w_intHeures > 23 OrElse w_intMinutes > 59 Then Return False
        p_dteDate = f_Jour_De_Base().AddHours(w_intHeures).AddMinutes(w_intMinutes)
        Return True
    End Function

    ''' <summary>
    ''' Lit une date dans la culture courante, ou en chiffres seuls (jour, jour et mois de l'année
    ''' courante, date complète). Le type date et heure garde l'heure saisie, aux minutes près.
    ''' </summary>
    Private Function f_Lire_Date(ByVal p_strTexte As String, ByRef p_dteDate As Date) As Boolean
        Dim w_Culture As CultureInfo = CultureInfo.CurrentCulture
        Dim w_dteDate As Date
        If Regex.IsMatch(p_strTexte, "^\d+$") Then
            If Not Date.TryParseExact(p_strTexte, _tabFormatsChiffres, w_Culture, DateTimeStyles.None, w_dteDate) Then Return False
            ' Un jour seul prend le mois courant, un jour et mois l'année courante.
            If p_strTexte.Length <= 2 Then
                w_dteDate = New Date(Date.Today.Year, Date.Today.Month, 1).AddDays(w_dteDate.Day - 1)
                If w_dteDate.Month <> Date.Today.Month Then Return False
            ElseIf p_strTexte.Length = 4 Then
                If w_dteDate.Day > Date.DaysInMonth(Date.Today.Year, w_dteDate.Month) Then Return False
                w_dteDate = New Date(Date.Today.Year, w_dteDate.Month, w_dteDate.Day)
            End If
        ElseIf Not Date.TryParse(p_strTexte, w_Culture, DateTimeStyles.AllowWhiteSpaces, w_dteDate) Then
            Return False
        End If
        If _eDataType = eDateTimeBoxDataType.DateHeure Then
            p_dteDate = w_dteDate.Date.AddHours(w_dteDate.Hour).AddMinutes(w_dteDate.Minute)
        Else
            p_dteDate = w_dteDate.Date
        End If
        Return True
    End Function

#End Region

#Region "Validation"

    ''' <summary>
    ''' Une boîte vide est valable (date nulle, p_Value = Nothing). Sinon le texte doit se lire
    ''' selon le type et la date tenir entre MinDate et MaxDate ; la boîte la reprend en forme et
    ''' p_Value la reçoit (Date).
    ''' </summary>
    Protected Overrides Function f_Valider_Saisie(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        Dim w_strTexte As String = p_Text.Trim
        If w_strTexte.Length = 0 Then
            Me.BoxText = ""
            p_Value = Nothing
            Return True
        End If
        Dim w_dteDate As Date
        Dim w_blnLue As Boolean
        If _eDataType = eDateTimeBoxDataType.Heure Then
            w_blnLue = f_Lire_Heure(w_strTexte, w_dteDate)
        Else
            w_blnLue = f_Lire_Date(w_strTexte, w_dteDate)
        End If
        If Not w_blnLue Then
            Me.f_Afficher_Message(Msg_IncorrectValue)
            Return False
        End If
        If w_dteDate < Me.MinDate OrElse w_dteDate > Me.MaxDate Then
            Me.f_Afficher_Message(Msg_MinMax.Replace("%1", Me.MinDate.ToShortDateString).Replace("%2", Me.MaxDate.ToShortDateString))
            Return False
        End If
        Me.BoxText = w_dteDate.ToString(f_Format, CultureInfo.CurrentCulture)
        p_Value = w_dteDate
        Return True
    End Function

#End Region

#Region "Boutons calendrier et heure"

    ''' <summary>
    ''' Le bouton calendrier sert aux types avec date, le bouton heure (TimeBtnVisible) aux types
    ''' avec heure.
    ''' </summary>
    Private Sub f_Afficher_Boutons()
        Me.RbtnVisible = (_eDataType <> eDateTimeBoxDataType.Heure)
        Me.Rbtn2Visible = _blnTimeBtnVisible AndAlso _eDataType <> eDateTimeBoxDataType.Date
    End Sub

    ''' <summary>
    ''' Propose une date (ou une heure) comme une saisie : elle passe la validation complète.
    ''' </summary>
    Private Sub f_Proposer_Date(ByVal p_dteDate As Date)
        Me.TextBox1.Text = p_dteDate.ToString(f_Format, CultureInfo.CurrentCulture)
        Me.Validate()
    End Sub

    ''' <summary>
    ''' Ouvre le calendrier sous la boîte ; le jour choisi garde l'heure de BoxDate.
    ''' </summary>
    Protected Overrides Sub OnRightButtonClick(ByVal e As EventArgs)
        MyBase.OnRightButtonClick(e)
        If Me.ReadOnly Then Exit Sub
        Using w_Picker As New VSPickerCalendar
            w_Picker.ButtonsVisible = False
            w_Picker.ShowWeekNumbers = Me.CalShowWeekNumbers
            w_Picker.Definir_Bornes(Me.MinDate, Me.MaxDate)
            w_Picker.CurrentDate = If(_blnNullDate, Date.Today, _dteDate)
            w_Picker.Location = f_Position_PopUp(w_Picker.Size)
            If w_Picker.ShowDialog(Me.FindForm()) = DialogResult.OK Then
                Dim w_dteHeure As TimeSpan = If(_blnNullDate, TimeSpan.Zero, _dteDate.TimeOfDay)
                Me.f_Proposer_Date(w_Picker.CurrentDate.Add(w_dteHeure))
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Ouvre sous la boîte la liste des heures, de Creneau en Creneau minutes.
    ''' </summary>
    Protected Overrides Sub OnRightButton2Click(ByVal e As EventArgs)
        MyBase.OnRightButton2Click(e)
        If Me.ReadOnly Then Exit Sub
        Dim w_intPas As Integer = If(Me.Creneau > 0, CInt(Me.Creneau), 60)
        _oMenuHeures.Items.Clear()
        For w_intMinutes As Integer = 0 To 1439 Step w_intPas
            Dim w_Item As New ToolStripMenuItem(New Date(1, 1, 1).AddMinutes(w_intMinutes).ToString("HH:mm"))
            w_Item.Tag = w_intMinutes
            _oMenuHeures.Items.Add(w_Item)
        Next
        _oMenuHeures.Show(Me, New Point(Me.TextBox1.Left, Me.TextBox1.Bottom))
    End Sub

    Private Sub _oMenuHeures_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles _oMenuHeures.ItemClicked
        Dim w_dteJour As Date = If(_blnNullDate AndAlso _eDataType = eDateTimeBoxDataType.DateHeure, Date.Today, f_Jour_De_Base())
        Me.f_Proposer_Date(w_dteJour.AddMinutes(CInt(e.ClickedItem.Tag)))
    End Sub

    ''' <summary>
    ''' Coin haut gauche d'une fenêtre ouverte sous la boîte, ramené dans l'écran.
    ''' </summary>
    Private Function f_Position_PopUp(ByVal p_Taille As Size) As Point
        Dim w_Point As Point = Me.PointToScreen(New Point(Me.TextBox1.Left, Me.TextBox1.Bottom))
        Dim w_Ecran As Rectangle = Screen.FromControl(Me).WorkingArea
        w_Point.X = Math.Max(w_Ecran.Left, Math.Min(w_Point.X, w_Ecran.Right - p_Taille.Width))
        w_Point.Y = Math.Max(w_Ecran.Top, Math.Min(w_Point.Y, w_Ecran.Bottom - p_Taille.Height))
        Return w_Point
    End Function

#End Region

#Region "Nom du jour"

    Protected Overrides Function f_Texte_Droite() As String
        If Not _blnDayNameVisible OrElse _blnNullDate OrElse _eDataType = eDateTimeBoxDataType.Heure Then Return ""
        Return _dteDate.ToString("dddd", CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' Place du nom de jour le plus long, pour que la boîte ne bouge pas d'un jour à l'autre.
    ''' </summary>
    Protected Overrides Function f_Largeur_Zone_Droite() As Integer
        If Not _blnDayNameVisible OrElse _eDataType = eDateTimeBoxDataType.Heure Then Return 0
        Dim w_intLargeur As Integer = 0
        For Each w_strJour As String In CultureInfo.CurrentCulture.DateTimeFormat.DayNames
            w_intLargeur = Math.Max(w_intLargeur, TextRenderer.MeasureText(w_strJour, Me.Font).Width)
        Next
        Return w_intLargeur + 3
    End Function

#End Region

End Class
