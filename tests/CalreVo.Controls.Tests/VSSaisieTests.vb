Imports System.Globalization
Imports System.Threading
Imports CalreVo.Controls
Imports Xunit

''' <summary>
''' The input boxes of CalreVo.Controls as the detail forms set and read them: numeric boxes
''' (bounds, decimals, zero handling), durations, dates (bounds, null date, time of day), e-mail,
''' and a form under Xvfb that takes input through focus changes.
''' </summary>
Public Class VSSaisieTests
    Implements IDisposable

    Private ReadOnly _oCultureAvant As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly _oForm As New Form

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        _oForm.Size = New Size(600, 300)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _oForm.Dispose()
        Thread.CurrentThread.CurrentCulture = _oCultureAvant
    End Sub

#Region "Outils"

    ''' <summary>
    ''' Adds the control to the test form and shows it.
    ''' </summary>
    Private Function f_Placer(Of T As Control)(ByVal p_Ctl As T) As T
        p_Ctl.Location = New Point(4, 4 + 24 * _oForm.Controls.Count)
        p_Ctl.Size = New Size(400, 20)
        _oForm.Controls.Add(p_Ctl)
        If Not _oForm.Visible Then _oForm.Show()
        Application.DoEvents()
        Return p_Ctl
    End Function

    ''' <summary>
    ''' Text box inside an input control, where the user types.
    ''' </summary>
    Private Shared Function f_Boite(ByVal p_Ctl As Control) As TextBox
        Return p_Ctl.Controls.OfType(Of TextBox)().First()
    End Function

    ''' <summary>
    ''' Runs p_Action and returns the texts of the message boxes it showed, each closed as it opens.
    ''' </summary>
    Private Shared Function f_Messages(ByVal p_Action As Action) As List(Of String)
        Dim oMessages As New List(Of String)
        Using oTimer As New System.Windows.Forms.Timer
            oTimer.Interval = 50
            AddHandler oTimer.Tick, Sub()
                                        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                            If oForm.GetType().Name = "MessageBoxForm" Then
                                                Dim oChamp = oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                                oMessages.Add(If(oChamp Is Nothing, oForm.Text, CStr(oChamp.GetValue(oForm))))
                                                oForm.Close()
                                            End If
                                        Next
                                    End Sub
            oTimer.Start()
            p_Action()
            oTimer.Stop()
        End Using
        Return oMessages
    End Function

    ''' <summary>
    ''' Types p_strTexte in the box and validates it the way the forms do (Validate), returning the
    ''' messages shown.
    ''' </summary>
    Private Shared Function f_Saisir(ByVal p_Ctl As VSBaseBox, ByVal p_strTexte As String) As List(Of String)
        f_Boite(p_Ctl).Text = p_strTexte
        Return f_Messages(Sub() p_Ctl.Validate())
    End Function

#End Region

#Region "Formulaire"

    ''' <summary>
    ''' A detail form: typing in a numeric box then moving to the next box validates the entry,
    ''' formats it and raises ValidatingValue with the number, before the form's Validated handler
    ''' reads Value; the tab control keeps each page's original place.
    ''' </summary>
    <Fact>
    Public Sub Formulaire_Saisie_Par_Changement_De_Focus()
        Dim oQuantite As VSTextBox = f_Placer(New VSTextBox With {.LabelText = "Quantité", .BoxDataType = eTextBoxDataType.Numerique, .ThousandsVisible = True})
        Dim oDuree As VSUniteTextBox = f_Placer(New VSUniteTextBox With {.LabelText = "Durée", .LabelUnite = "h"})
        Dim oOnglets As VSCustomTabControl = f_Placer(New VSCustomTabControl With {.TabStyle = VSCustomTabControl.eTabStyle.THEME_3})
        oOnglets.TabPages.Add(New VSCustomTabPage With {.Text = "Général"})
        oOnglets.TabPages.Add(New VSCustomTabPage With {.Text = "Notes", .TabState = VSCustomTabPage.eTabState.HasData})
        Dim oValeurs As New List(Of Object), decLue As Decimal = -1
        AddHandler oQuantite.ValidatingValue, Sub(s, e) oValeurs.Add(e.Value)
        AddHandler oQuantite.Validated, Sub(s, e) decLue = oQuantite.Value
        _oForm.Activate()

        f_Boite(oQuantite).Focus()
        f_Boite(oQuantite).Text = "1234,5"
        f_Boite(oDuree).Focus()
        Application.DoEvents()

        Assert.Equal("1 234,50", oQuantite.BoxText.Replace(ChrW(&HA0), " ").Replace(ChrW(&H202F), " "))
        Assert.Equal(New Object() {1234.5D}, oValeurs.ToArray)
        Assert.Equal(1234.5D, decLue)
        Assert.Equal(1, CType(oOnglets.TabPages(1), VSCustomTabPage).OriginalIndex)
    End Sub

#End Region

#Region "Boîtes numériques"

    ''' <summary>
    ''' Decimal entry: either separator, rounded to DecimalDigits; MinValue (0 unless set) and
    ''' MaxValue refuse with Msg_MinMax (bounds filled in) and leave the text in the box for
    ''' correction while BoxText keeps the last accepted value; an integer box refuses decimals.
    ''' </summary>
    <Fact>
    Public Sub Numerique_Lecture_Arrondi_Et_Bornes()
        Dim oPoids As VSTextBox = f_Placer(New VSTextBox With {.BoxDataType = eTextBoxDataType.Numeric, .MaxValue = 1})
        Assert.Empty(f_Saisir(oPoids, "0.257"))
        Assert.Equal("0,26", oPoids.BoxText)
        Assert.Equal(0.26D, oPoids.Value)
        Assert.Equal(New String() {"La valeur doit être comprise entre 0 et 1."}, f_Saisir(oPoids, "-0,5").ToArray)
        Assert.Equal("0,26", oPoids.BoxText)

        Dim oMois As VSTextBox = f_Placer(New VSTextBox With {.BoxDataType = eTextBoxDataType.vsInteger, .MinValue = 1, .MaxValue = 12})
        oMois.SetValue(2)
        Assert.Equal(New String() {"La valeur doit être comprise entre 1 et 12."}, f_Saisir(oMois, "13").ToArray)
        Assert.Equal("13", f_Boite(oMois).Text)
        Assert.Equal("2", oMois.BoxText)
        Assert.Equal(New String() {VSTextBox.Msg_IncorrectValue}, f_Saisir(oMois, "2,5").ToArray)
        Assert.Empty(f_Saisir(oMois, " 7 "))
        Assert.Equal(7, oMois.GetIntegerValue)
    End Sub

    ''' <summary>
    ''' ZeroValue: shown as "0" (an empty entry becomes 0), shown empty, or refused when typed (the
    ''' box may stay empty: ctlConfigImportExport clears its purge box to turn purging off).
    ''' </summary>
    <Fact>
    Public Sub Numerique_Traitement_Du_Zero()
        Dim oAffiche As VSTextBox = f_Placer(New VSTextBox With {.BoxDataType = eTextBoxDataType.Integer, .ZeroValue = eTextBoxZero.AcceptZero})
        Assert.Empty(f_Saisir(oAffiche, ""))
        Assert.Equal("0", oAffiche.BoxText)

        Dim oVide As VSTextBox = f_Placer(New VSTextBox With {.BoxDataType = eTextBoxDataType.Integer, .ZeroValue = eTextBoxZero.Hide})
        Assert.Empty(f_Saisir(oVide, "0"))
        Assert.Equal("", oVide.BoxText)
        oVide.SetValue(0)
        Assert.Equal("", oVide.BoxText)
        Assert.Equal(0D, oVide.Value)

        Dim oInterdit As VSTextBox = f_Placer(New VSTextBox With {.BoxDataType = eTextBoxDataType.Integer, .ZeroValue = eTextBoxZero.vsDenied})
        Assert.Single(f_Saisir(oInterdit, "0"))
        Assert.Empty(f_Saisir(oInterdit, ""))
        Assert.Equal("", oInterdit.BoxText)
    End Sub

    ''' <summary>
    ''' A Validated handler that validates its box again (frmSaisieCadence, whose TypeNumerique
    ''' boxes hold whole numbers) is not raised a second time.
    ''' </summary>
    <Fact>
    Public Sub Validated_Qui_Revalide_Sa_Boite()
        Dim oCadence As VSTextBox = f_Placer(New VSTextBox With {.BoxDataType = eTextBoxDataType.TypeNumerique})
        Dim intValidated As Integer = 0
        AddHandler oCadence.Validated, Sub(s, e)
                                           intValidated += 1
                                           oCadence.Validate()
                                       End Sub
        Assert.Empty(f_Saisir(oCadence, "80"))
        Assert.Equal(1, intValidated)
        Assert.Equal("80", oCadence.BoxText)
    End Sub

    ''' <summary>
    ''' The form validating every box (Mono: each box before its text box) checks a typed text
    ''' once: what a Validated handler puts back stays (frmDetailOrdoPoidsTabou puts "0,00" in an
    ''' emptied weight box).
    ''' </summary>
    <Fact>
    Public Sub Validation_Du_Formulaire_Garde_Le_Texte_Remis()
        Dim oPoids As VSTextBox = f_Placer(New VSTextBox With {.BoxDataType = eTextBoxDataType.Numeric, .MaxValue = 1, .ZeroValue = eTextBoxZero.Hide})
        AddHandler oPoids.Validated, Sub(s, e) If oPoids.BoxText.Length = 0 Then oPoids.BoxText = "0,00"
        f_Boite(oPoids).Text = "0"
        Assert.Empty(f_Messages(Sub() _oForm.ValidateChildren()))
        Assert.Equal("0,00", oPoids.BoxText)
    End Sub

    ''' <summary>
    ''' A form refusing the value in ValidatingValue (frmDetailLien2) gets the previous value back.
    ''' </summary>
    <Fact>
    Public Sub ValidatingValue_Refuse_Rend_La_Valeur_Precedente()
        Dim oChevauchement As VSUniteTextBox = f_Placer(New VSUniteTextBox)
        oChevauchement.Valeur = 30
        AddHandler oChevauchement.ValidatingValue, Sub(s, e) e.Cancel = (e.Value > 60)
        Assert.Empty(f_Saisir(oChevauchement, "2h"))
        Assert.Equal("0:30", oChevauchement.BoxText)
        Assert.Equal(Of Object)(30L, oChevauchement.Valeur)
        Assert.Empty(f_Saisir(oChevauchement, "0:45"))
        Assert.Equal(Of Object)(45L, oChevauchement.Valeur)
    End Sub

#End Region

#Region "Durées"

    ''' <summary>
    ''' Durations in minutes from hours:minutes, minutes, hours or days; a lone minute digit counts
    ''' as tens; MaxValue bounds the entry; wrong text gets Msg_IncorrectDuree; empty is Nothing.
    ''' </summary>
    <Fact>
    Public Sub Duree_Formats_Et_Bornes()
        Dim oPassage As VSUniteTextBox = f_Placer(New VSUniteTextBox With {.BoxDataType = eUniteBoxDataType.Heures_Minutes_Secondes, .MaxValue = 60000})
        For Each oCas In {Tuple.Create("1h3", 90L, "1:30"), Tuple.Create("45m", 45L, "0:45"), Tuple.Create("2", 120L, "2:00"), Tuple.Create("2j5", 3180L, "53:00")}
            Assert.Empty(f_Saisir(oPassage, oCas.Item1))
            Assert.Equal(Of Object)(oCas.Item2, oPassage.Valeur)
            Assert.Equal(oCas.Item3, oPassage.BoxText)
        Next
        Assert.Equal(New String() {VSUniteTextBox.Msg_IncorrectDuree}, f_Saisir(oPassage, "1h3x").ToArray)
        Assert.Equal(New String() {"La valeur doit être comprise entre 0:00 et 1000:00."}, f_Saisir(oPassage, "1001:00").ToArray)
        oPassage.Valeur = Nothing
        Assert.Equal("", oPassage.BoxText)
        Assert.Null(oPassage.Valeur)
    End Sub

    ''' <summary>
    ''' An imposed duration: unchecked, the box is read-only; CheckState raises CheckChange and
    ''' unlocks it (ctlDetailTacheIndustrie).
    ''' </summary>
    <Fact>
    Public Sub Duree_Imposee_Par_La_Case()
        Dim oPassage As VSUniteTextBox = f_Placer(New VSUniteTextBox With {.CheckBoxVisible = True})
        Dim intChangements As Integer = 0
        AddHandler oPassage.CheckChange, Sub(ByRef s As Object, e As EventArgs) intChangements += 1
        Assert.True(f_Boite(oPassage).ReadOnly)
        oPassage.CheckState = True
        Assert.Equal(1, intChangements)
        Assert.False(f_Boite(oPassage).ReadOnly)
        oPassage.ReadOnly = True
        Assert.True(f_Boite(oPassage).ReadOnly)
    End Sub

    ''' <summary>
    ''' Integer and decimal unit boxes: thousands separator, decimals, and the 0..MaxValue range.
    ''' </summary>
    <Fact>
    Public Sub Unite_Nombres()
        Dim oQuantite As VSUniteTextBox = f_Placer(New VSUniteTextBox With {.BoxDataType = eUniteBoxDataType.NumériqueEntier, .ThousandsVisible = True, .MaxValue = 21474836})
        Assert.Empty(f_Saisir(oQuantite, "12345"))
        Assert.Equal(Of Object)(12345L, oQuantite.Valeur)
        Assert.Equal("12 345", oQuantite.BoxText.Replace(ChrW(&HA0), " ").Replace(ChrW(&H202F), " "))
        Assert.Single(f_Saisir(oQuantite, "-3"))
        Dim oCadence As VSUniteTextBox = f_Placer(New VSUniteTextBox With {.BoxDataType = eUniteBoxDataType.Decimal})
        Assert.Empty(f_Saisir(oCadence, "2.5"))
        Assert.Equal(Of Object)(2.5D, oCadence.Valeur)
        Assert.Equal("2,50", oCadence.BoxText)
    End Sub

#End Region

#Region "Dates"

    ''' <summary>
    ''' Dates outside MinDate..MaxDate are refused with Msg_MinMax; an emptied box holds the null
    ''' date and BoxDate reads MinDate; DateChanged follows each real change only.
    ''' </summary>
    <Fact>
    Public Sub Date_Bornes_Et_Date_Nulle()
        Dim oJour As VSDateTimeBox = f_Placer(New VSDateTimeBox With {.MinDate = New Date(2024, 1, 1), .MaxDate = New Date(2024, 12, 31)})
        Dim intChangements As Integer = 0
        AddHandler oJour.DateChanged, Sub(s, e) intChangements += 1
        Assert.True(oJour.IsNullDate)
        Assert.Empty(f_Saisir(oJour, "14/07/2024"))
        Assert.Equal(New Date(2024, 7, 14), oJour.BoxDate)
        Assert.Equal(New String() {"La date doit être comprise entre le 01/01/2024 et le 31/12/2024."}, f_Saisir(oJour, "01/01/2025").ToArray)
        Assert.Equal(New String() {VSDateTimeBox.Msg_IncorrectValue}, f_Saisir(oJour, "31/02/2024").ToArray)
        oJour.BoxDate = New Date(2024, 7, 14)
        Assert.Equal(1, intChangements)
        Assert.Empty(f_Saisir(oJour, ""))
        Assert.True(oJour.IsNullDate)
        Assert.Equal(oJour.MinDate, oJour.BoxDate)
        Assert.Equal(2, intChangements)
        oJour.SetNullDate()
        Assert.Equal(2, intChangements)
    End Sub

    ''' <summary>
    ''' A time box keeps the day of BoxDate: the day forms store MinDate plus the time of day
    ''' (ctlDetailJourType), and the date and time type keeps the hour typed.
    ''' </summary>
    <Fact>
    Public Sub Heure_Sur_Le_Jour_De_La_Boite()
        Dim oPause As VSDateTimeBox = f_Placer(New VSDateTimeBox With {.BoxDataType = eDateTimeBoxDataType.HourMinute})
        oPause.BoxDate = oPause.MinDate.AddMinutes(150)
        Assert.Equal("02:30", oPause.BoxText)
        Assert.Empty(f_Saisir(oPause, "8h30"))
        Assert.Equal(oPause.MinDate.AddMinutes(510), oPause.BoxDate)
        Assert.Single(f_Saisir(oPause, "25:00"))

        Dim oDebut As VSDateTimeBox = f_Placer(New VSDateTimeBox With {.BoxDataType = eDateTimeBoxDataType.DateHeureSaisieMois})
        Assert.Empty(f_Saisir(oDebut, "14/07/2024 16:45"))
        Assert.Equal(New Date(2024, 7, 14, 16, 45, 0), oDebut.BoxDate)
    End Sub

#End Region

#Region "Adresse e-mail"

    ''' <summary>
    ''' VSEmailTextBox (CalreVo.Controls) on the VSTextBox cycle: a valid address is kept and passed to
    ''' ValidatingValue, a wrong one gets Msg_IncorrectEmail, a blank box is accepted.
    ''' </summary>
    <Fact>
    Public Sub Email_Validation()
        Dim oEmail As VSEmailTextBox = f_Placer(New VSEmailTextBox With {.LabelText = "E-mail"})
        Dim oValeurs As New List(Of Object)
        AddHandler oEmail.ValidatingValue, Sub(s, e) oValeurs.Add(e.Value)
        Assert.Empty(f_Saisir(oEmail, "jean.dupont@exemple.fr"))
        Assert.Equal("jean.dupont@exemple.fr", oEmail.BoxText)
        Assert.Equal(New String() {VSEmailTextBox.Msg_IncorrectEmail}, f_Saisir(oEmail, "jean.dupont@exemple").ToArray)
        Assert.Empty(f_Saisir(oEmail, "  "))
        Assert.Equal(New Object() {"jean.dupont@exemple.fr", "  "}, oValeurs.ToArray)
    End Sub

#End Region

End Class
