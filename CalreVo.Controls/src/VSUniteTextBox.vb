Imports System.ComponentModel
Imports System.Text.RegularExpressions

''' <summary>
''' Boîte de saisie d'une valeur suivie de son unité (LabelUnite). Par défaut la valeur est une
''' durée en minutes, saisie et affichée en heures:minutes ; elle peut aussi être un entier, un
''' décimal ou un texte. Valeur vaut Nothing quand la boîte est vide. Une case à cocher
''' (CheckBoxVisible) peut précéder la boîte : décochée, la valeur n'est pas saisissable.
''' </summary>
Public Class VSUniteTextBox
    Inherits VSBaseBox

#Region "Déclarations"

    ''' <summary>
    ''' Formats de durée acceptés, essayés dans l'ordre : heures séparateur minutes ("1:30",
    ''' "1h3" = 1 h 30), minutes seules ("45m"), heures seules ("2"), jours et heures ("2j5").
    ''' </summary>
    Private Shared ReadOnly _tabRegexDuree() As Regex = { _
        New Regex("^\s*(\d*)\s*[:.,h]\s*(([0-6]?|[0-6]\d))\s*[m]?\s*$", RegexOptions.IgnoreCase), _
        New Regex("^\s*(\d+)\s*[m]\s*$", RegexOptions.IgnoreCase), _
        New Regex("^\s*(\d+)\s*$", RegexOptions.IgnoreCase), _
        New Regex("^\s*(\d+)\s*[dj]\s*(([01]?\d?|[2]?[0-3]?))\s*[h]?\s*$", RegexOptions.IgnoreCase)}

    Private Const c_intLargeurCase As Integer = 16

    Private WithEvents _chkCase As CheckBox
    Private _strLabelUnite As String = ""
    Private _blnCheckBoxVisible As Boolean = False

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        _chkCase = New CheckBox
        _chkCase.Name = "chkCase"
        _chkCase.Size = New Size(c_intLargeurCase, c_intLargeurCase)
        _chkCase.Visible = False
        _chkCase.TabIndex = 1
        Me.Controls.Add(_chkCase)
    End Sub

#End Region

#Region "Messages"

    ' Textes partagés par toutes les boîtes ; claWinMain les traduit au démarrage.
    <Browsable(False)> Public Shared Property Msg_IncorrectValue As String = "Valeur incorrecte."

    ''' <summary>
    ''' %1 et %2 y prennent les bornes.
    ''' </summary>
    <Browsable(False)> Public Shared Property Msg_MinMax As String = "La valeur doit être comprise entre %1 et %2."

    <Browsable(False)> Public Shared Property Msg_Copy As String = "Copier"

    <Browsable(False)> Public Shared Property Msg_IncorrectDuree As String = "Valeur incorrecte. Veuillez saisir au format Heures - Minutes."

#End Region

#Region "Propriétés"

    <Category("Données"), DefaultValue(GetType(eUniteBoxDataType), "Duree"), Description("Type de la valeur saisie.")> _
    Public Property BoxDataType As eUniteBoxDataType = eUniteBoxDataType.Duree

    <Category("Données"), Description("Plus grande valeur acceptée (minutes pour une durée) ; la plus petite est 0.")> _
    Public Property MaxValue As Long = Integer.MaxValue

    <Category("Données"), DefaultValue(GetType(eTextBoxZero), "Affiche"), Description("Traitement de la valeur zéro.")> _
    Public Property ZeroValue As eTextBoxZero = eTextBoxZero.Affiche

    <Category("Données"), DefaultValue(2), Description("Nombre de décimales d'une valeur décimale.")> _
    Public Property DecimalDigits As Integer = 2

    <Category("Données"), DefaultValue(False), Description("Indique si les milliers sont séparés.")> _
    Public Property ThousandsVisible As Boolean = False

    <Category("Box"), Localizable(True), DefaultValue(""), Description("Unité affichée à droite de la boite.")> _
    Public Property LabelUnite() As String
        Get
            Return _strLabelUnite
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            _strLabelUnite = Value
            Me.PerformLayout()
        End Set
    End Property

    <Category("Box"), DefaultValue(False), Description("Indique si une case à cocher précède la boite.")> _
    Public Property CheckBoxVisible() As Boolean
        Get
            Return _blnCheckBoxVisible
        End Get
        Set(ByVal Value As Boolean)
            _blnCheckBoxVisible = Value
            _chkCase.Visible = Value
            Me.f_Appliquer_Lecture_Seule()
            Me.PerformLayout()
        End Set
    End Property

    ''' <summary>
    ''' État de la case à cocher ; le changer lève CheckChange.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CheckState() As Boolean
        Get
            Return _chkCase.Checked
        End Get
        Set(ByVal Value As Boolean)
            _chkCase.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' Valeur de la boîte : minutes (Long) pour une durée, Long pour un entier, Decimal pour un
    ''' décimal, le texte pour un texte ; Nothing si la boîte est vide. Affectée (Nothing vide la
    ''' boîte), elle est mise en forme selon le type.
    ''' </summary>
    <Category("Données"), Description("Valeur de la boite.")> _
    Public Property Valeur() As Object
        Get
            Dim w_strTexte As String = Me.BoxText.Trim
            If w_strTexte.Length = 0 Then Return Nothing
            Select Case Me.BoxDataType
                Case eUniteBoxDataType.Texte
                    Return Me.BoxText
                Case eUniteBoxDataType.Duree
                    Dim w_lngMinutes As Long
                    If f_Lire_Duree(w_strTexte, w_lngMinutes) Then Return w_lngMinutes
                Case Else
                    Dim w_decValeur As Decimal
                    If VSNombre.f_Lire(w_strTexte, w_decValeur) Then
                        If Me.BoxDataType = eUniteBoxDataType.Entier Then Return CLng(Decimal.Truncate(w_decValeur))
                        Return w_decValeur
                    End If
            End Select
            Return Nothing
        End Get
        Set(ByVal Value As Object)
            If Value Is Nothing OrElse IsDBNull(Value) Then
                Me.BoxText = ""
            ElseIf Me.BoxDataType = eUniteBoxDataType.Texte Then
                Me.BoxText = CStr(Value)
            Else
                Me.BoxText = f_Formater(CDec(Value))
            End If
        End Set
    End Property

#End Region

#Region "Evènements"

    ''' <summary>
    ''' Levé quand la case à cocher change d'état, par l'utilisateur ou par CheckState.
    ''' </summary>
    Public Event CheckChange(ByRef sender As Object, ByVal e As EventArgs)

    Private Sub _chkCase_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _chkCase.CheckedChanged
        Me.f_Appliquer_Lecture_Seule()
        RaiseEvent CheckChange(Me, e)
    End Sub

#End Region

#Region "Durées et nombres"

    ''' <summary>
    ''' Lit une durée saisie (voir _tabRegexDuree) en minutes. Exemple : "2j5" donne 2 x 1440 +
    ''' 5 x 60 = 3180.
    ''' </summary>
    Private Shared Function f_Lire_Duree(ByVal p_strTexte As String, ByRef p_lngMinutes As Long) As Boolean
        Dim w_Match As Match
        Dim w_lngJours As Long = 0, w_lngHeures As Long = 0, w_lngMinutes As Long = 0
        w_Match = _tabRegexDuree(0).Match(p_strTexte)
        If w_Match.Success Then
            Dim w_strMinutes As String = w_Match.Groups(2).Value
            ' Un seul chiffre de minutes compte en dizaines : "1h3" vaut 1 h 30.
            If w_strMinutes.Length = 1 Then w_strMinutes &= "0"
            If Not f_Lire_Entier(w_Match.Groups(1).Value, w_lngHeures) OrElse Not f_Lire_Entier(w_strMinutes, w_lngMinutes) Then Return False
        ElseIf _tabRegexDuree(1).Match(p_strTexte).Success Then
            If Not f_Lire_Entier(_tabRegexDuree(1).Match(p_strTexte).Groups(1).Value, w_lngMinutes) Then Return False
        ElseIf _tabRegexDuree(2).Match(p_strTexte).Success Then
            If Not f_Lire_Entier(_tabRegexDuree(2).Match(p_strTexte).Groups(1).Value, w_lngHeures) Then Return False
        ElseIf _tabRegexDuree(3).Match(p_strTexte).Success Then
            w_Match = _tabRegexDuree(3).Match(p_strTexte)
            If Not f_Lire_Entier(w_Match.Groups(1).Value, w_lngJours) OrElse Not f_Lire_Entier(w_Match.Groups(2).Value, w_lngHeures) Then Return False
        Else
            Return False
        End If
        p_lngMinutes = w_lngMinutes + w_lngJours * 1440 + w_lngHeures * 60
        Return True
    End Function

    ''' <summary>
    ''' Un groupe vide vaut 0 ; un nombre trop grand est refusé.
    ''' </summary>
    Private Shared Function f_Lire_Entier(ByVal p_strTexte As String, ByRef p_lngValeur As Long) As Boolean
        If p_strTexte.Trim.Length = 0 Then
            p_lngValeur = 0
            Return True
        End If
        Return Long.TryParse(p_strTexte, p_lngValeur) AndAlso p_lngValeur < Integer.MaxValue
    End Function

    ''' <summary>
    ''' Écrit une valeur selon le type : une durée en heures:minutes (les heures dépassent 23, une
    ''' durée nulle ou négative s'écrit "0:00"), un nombre avec ses décimales. Zéro s'écrit vide si
    ''' ZeroValue le cache.
    ''' </summary>
    Private Function f_Formater(ByVal p_decValeur As Decimal) As String
        If p_decValeur = 0 AndAlso Me.ZeroValue = eTextBoxZero.ZeroEmpty Then Return ""
        Select Case Me.BoxDataType
            Case eUniteBoxDataType.Duree
                Dim w_lngMinutes As Long = CLng(Decimal.Round(p_decValeur))
                If w_lngMinutes <= 0 Then Return "0:00"
                Return (w_lngMinutes \ 60).ToString & ":" & (w_lngMinutes Mod 60).ToString("00")
            Case eUniteBoxDataType.Decimal
                Return VSNombre.f_Formater(p_decValeur, Me.DecimalDigits, Me.ThousandsVisible)
            Case Else
                Return VSNombre.f_Formater(p_decValeur, 0, Me.ThousandsVisible)
        End Select
    End Function

#End Region

#Region "Validation"

    ''' <summary>
    ''' Texte : toute saisie est valable. Sinon une saisie vide vaut 0 (et reste vide, sans
    ''' valeur, si ZeroValue interdit zéro) ; une durée doit suivre un des formats de durée, un nombre se lire (entier
    ''' pour le type Entier) ; la valeur doit tenir entre 0 et MaxValue. La boîte reprend la valeur
    ''' mise en forme ; p_Value la reçoit (Long, ou Decimal pour le type décimal).
    ''' </summary>
    Protected Overrides Function f_Valider_Saisie(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        If Me.BoxDataType = eUniteBoxDataType.Texte Then Return MyBase.f_Valider_Saisie(p_Text, p_Value)
        Dim w_strTexte As String = p_Text.Trim
        Dim w_decValeur As Decimal = 0
        If w_strTexte.Length > 0 Then
            If Me.BoxDataType = eUniteBoxDataType.Duree Then
                Dim w_lngMinutes As Long
                If Not f_Lire_Duree(w_strTexte, w_lngMinutes) Then
                    Me.f_Afficher_Message(Msg_IncorrectDuree)
                    Return False
                End If
                w_decValeur = w_lngMinutes
            ElseIf Not VSNombre.f_Lire(w_strTexte, w_decValeur) _
                   OrElse (Me.BoxDataType = eUniteBoxDataType.Entier AndAlso w_decValeur <> Decimal.Truncate(w_decValeur)) Then
                Me.f_Afficher_Message(Msg_IncorrectValue)
                Return False
            End If
            If Me.BoxDataType = eUniteBoxDataType.Decimal Then w_decValeur = Math.Round(w_decValeur, Me.DecimalDigits)
            If w_decValeur < 0 OrElse w_decValeur > Me.MaxValue Then
                Me.f_Afficher_Message(Msg_MinMax.Replace("%1", f_Formater(0)).Replace("%2", f_Formater(Me.MaxValue)))
                Return False
            End If
        End If
        If w_decValeur = 0 AndAlso Me.ZeroValue = eTextBoxZero.VSZERO_INTERDIT Then
            ' Zéro interdit : seul un zéro saisi est refusé, la boîte peut rester vide
            If w_strTexte.Length = 0 Then
                p_Value = Nothing
                Return True
            End If
            Me.f_Afficher_Message(Msg_IncorrectValue)
            Return False
        End If
        Me.BoxText = f_Formater(w_decValeur)
        If Me.BoxDataType = eUniteBoxDataType.Decimal Then
            p_Value = w_decValeur
        Else
            p_Value = CLng(w_decValeur)
        End If
        Return True
    End Function

    Protected Overrides Function f_Texte_Copier() As String
        Return Msg_Copy
    End Function

#End Region

#Region "Case à cocher et unité"

    ''' <summary>
    ''' Verrouillée en lecture seule, ou quand la case est visible et décochée.
    ''' </summary>
    Protected Overrides Function f_Boite_Verrouillee() As Boolean
        Return Me.ReadOnly OrElse (_blnCheckBoxVisible AndAlso _chkCase IsNot Nothing AndAlso Not _chkCase.Checked)
    End Function

    Protected Overrides Sub f_Appliquer_Lecture_Seule()
        MyBase.f_Appliquer_Lecture_Seule()
        If _chkCase IsNot Nothing Then _chkCase.Enabled = Not Me.ReadOnly
    End Sub

    Protected Overrides Function f_Largeur_Zone_Gauche() As Integer
        If _blnCheckBoxVisible Then Return c_intLargeurCase + 3
        Return 0
    End Function

    Protected Overrides Function f_Texte_Droite() As String
        Return _strLabelUnite
    End Function

    Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
        MyBase.OnLayout(e)
        If _chkCase IsNot Nothing Then
            _chkCase.Location = New Point(Me.ZoneGauche.Left, Math.Max(0, (Math.Min(Me.Height, Me.TextBox1.Height) - c_intLargeurCase) \ 2))
        End If
    End Sub

#End Region

End Class
