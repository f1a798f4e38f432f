Imports System.Globalization
Imports CalreVo.Kernel

''' <summary>
''' Saisie de la valeur d'une zone paramétrable (n° Numero_Zone) : son libellé (Label), puis à
''' PositionGauche la zone de saisie. La valeur se lit et s'écrit typée selon le type de la zone
''' (Valeur) et se range sous forme de texte (ToString) ; une valeur trop longue pour son champ
''' de stockage est refusée avec le message Texte_Longueur_Champ.
''' </summary>
Public Class ctlSaisieZoneParametrable
    Inherits UserControl

#Region "Déclarations"
    Private WithEvents lbl_Label As Label
    Private WithEvents txt_Valeur As TextBox

    Private _shtNumeroZone As Short = 0
    Private _shtPositionGauche As Short = 0
    Private _eType As eNumTypeZone = eNumTypeZone.TEXTE
    Private _strPaysTelephone As String = "FR"
    Private _strTexteLongueurChamp As String = String.Empty

    ' Longueur du champ de stockage d'une donnée paramétrable
    Private Const cst_LONGUEUR_STOCKAGE As Integer = 255
    ' Format de stockage des dates
    Private Const cst_FORMAT_DATE As String = "yyyy-MM-dd HH:mm"
#End Region

#Region "Constructeur"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lbl_Label = New Label
        Me.txt_Valeur = New TextBox
        Me.SuspendLayout()
        Me.lbl_Label.AutoEllipsis = True
        Me.lbl_Label.Location = New Point(0, 0)
        Me.lbl_Label.Name = "lbl_Label"
        Me.lbl_Label.TextAlign = ContentAlignment.MiddleLeft
        Me.txt_Valeur.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        Me.txt_Valeur.Name = "txt_Valeur"
        Me.txt_Valeur.TabIndex = 0
        Me.Controls.Add(Me.lbl_Label)
        Me.Controls.Add(Me.txt_Valeur)
        Me.Name = "ctlSaisieZoneParametrable"
        Me.Size = New Size(483, 20)
        Me.ResumeLayout(False)
        f_Disposer()
    End Sub
#End Region

#Region "Propriétés"
    Public Property Numero_Zone() As Short
        Get
            Return _shtNumeroZone
        End Get
        Set(ByVal value As Short)
            _shtNumeroZone = value
        End Set
    End Property

    ''' <summary>Libellé de la zone.</summary>
    Public Property Label() As String
        Get
            Return lbl_Label.Text
        End Get
        Set(ByVal value As String)
            lbl_Label.Text = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Abscisse de la zone de saisie (largeur du libellé).</summary>
    Public Property PositionGauche() As Short
        Get
            Return _shtPositionGauche
        End Get
        Set(ByVal value As Short)
            _shtPositionGauche = value
            f_Disposer()
        End Set
    End Property

    Public Property Type() As eNumTypeZone
        Get
            Return _eType
        End Get
        Set(ByVal value As eNumTypeZone)
            Dim l_oValeur As Object = Valeur
            _eType = value
            Valeur = l_oValeur
        End Set
    End Property

    ''' <summary>Pays des numéros de téléphone (format d'affichage).</summary>
    Public Property PaysTelephone() As String
        Get
            Return _strPaysTelephone
        End Get
        Set(ByVal value As String)
            _strPaysTelephone = If(value, String.Empty)
        End Set
    End Property

    Public Property LectureSeule() As Boolean
        Get
            Return txt_Valeur.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            txt_Valeur.ReadOnly = value
        End Set
    End Property

    ''' <summary>Message d'une valeur trop longue pour son champ de stockage (%/ : saut de ligne).</summary>
    Public Property Texte_Longueur_Champ() As String
        Get
            Return _strTexteLongueurChamp
        End Get
        Set(ByVal value As String)
            _strTexteLongueurChamp = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>
    ''' Valeur typée de la zone (Nothing si vide) : date, nombre, case à cocher ou texte selon le
    ''' type ; une valeur texte rangée est relue dans son type.
    ''' </summary>
    Public Property Valeur() As Object
        Get
            Dim l_strTexte As String = txt_Valeur.Text.Trim
            If l_strTexte.Length = 0 Then Return Nothing
            Select Case f_Nature()
                Case TypeCode.DateTime
                    Dim l_dteValeur As Date
                    If Date.TryParse(l_strTexte, CultureInfo.CurrentCulture, DateTimeStyles.None, l_dteValeur) Then Return l_dteValeur
                Case TypeCode.Int32
                    Dim l_intValeur As Integer
                    If Integer.TryParse(l_strTexte, NumberStyles.Integer Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, l_intValeur) Then Return l_intValeur
                Case TypeCode.Decimal
                    Dim l_decValeur As Decimal
                    If Decimal.TryParse(l_strTexte, NumberStyles.Number, CultureInfo.CurrentCulture, l_decValeur) Then Return l_decValeur
                Case TypeCode.Boolean
                    Return f_Est_Coche(l_strTexte)
            End Select
            Return txt_Valeur.Text
        End Get
        Set(ByVal value As Object)
            txt_Valeur.Text = f_Texte_Affiche(value)
        End Set
    End Property
#End Region

#Region "Méthodes"
    ''' <summary>Valeur rangée de la zone : texte, dates et nombres au format invariant.</summary>
    Public Overrides Function ToString() As String
        Dim l_oValeur As Object = Valeur
        If l_oValeur Is Nothing Then Return String.Empty
        Select Case System.Type.GetTypeCode(l_oValeur.GetType)
            Case TypeCode.DateTime
                Return CDate(l_oValeur).ToString(cst_FORMAT_DATE, CultureInfo.InvariantCulture)
            Case TypeCode.Int32, TypeCode.Decimal
                Return Convert.ToString(l_oValeur, CultureInfo.InvariantCulture)
            Case TypeCode.Boolean
                Return If(CBool(l_oValeur), "1", "0")
            Case Else
                Return CStr(l_oValeur)
        End Select
    End Function

    ''' <summary>Vrai si la valeur saisie diffère de la valeur rangée p_strValeurRangee.</summary>
    Public Function ControleChangementDonnee(ByVal p_strValeurRangee As String) As Boolean
        Return Me.ToString <> f_Ranger(p_strValeurRangee)
    End Function

    ' Nature des valeurs selon le nom du type de zone
    Private Function f_Nature() As TypeCode
        Dim l_strType As String = _eType.ToString.ToUpper
        If l_strType.Contains("DATE") OrElse l_strType.Contains("HEURE") Then Return TypeCode.DateTime
        If l_strType.Contains("ENTIER") Then Return TypeCode.Int32
        If l_strType.Contains("NUM") OrElse l_strType.Contains("DECIMAL") Then Return TypeCode.Decimal
        If l_strType.Contains("CASE") OrElse l_strType.Contains("BOOL") Then Return TypeCode.Boolean
        Return TypeCode.String
    End Function

    ' Texte affiché d'une valeur (typée, ou rangée sous forme de texte)
    Private Function f_Texte_Affiche(ByVal p_oValeur As Object) As String
        If p_oValeur Is Nothing OrElse IsDBNull(p_oValeur) Then Return String.Empty
        If TypeOf p_oValeur Is String Then
            Dim l_strRangee As String = CStr(p_oValeur)
            Select Case f_Nature()
                Case TypeCode.DateTime
                    Dim l_dteValeur As Date
                    If Date.TryParseExact(l_strRangee, cst_FORMAT_DATE, CultureInfo.InvariantCulture, DateTimeStyles.None, l_dteValeur) Then p_oValeur = l_dteValeur
                Case TypeCode.Int32, TypeCode.Decimal
                    Dim l_decValeur As Decimal
                    If Decimal.TryParse(l_strRangee, NumberStyles.Number, CultureInfo.InvariantCulture, l_decValeur) Then p_oValeur = l_decValeur
                Case TypeCode.Boolean
                    If l_strRangee.Length > 0 Then p_oValeur = f_Est_Coche(l_strRangee)
            End Select
        End If
        If TypeOf p_oValeur Is Date Then Return CDate(p_oValeur).ToString(If(CDate(p_oValeur).TimeOfDay.Ticks = 0, "d", "g"), CultureInfo.CurrentCulture)
        If TypeOf p_oValeur Is Boolean Then Return If(CBool(p_oValeur), "X", String.Empty)
        If TypeOf p_oValeur Is String AndAlso _eType.ToString.ToUpper.Contains("TEL") Then Return f_Format_Telephone(CStr(p_oValeur))
        Return Convert.ToString(p_oValeur, CultureInfo.CurrentCulture)
    End Function

    ' Valeur rangée relue puis rangée à nouveau (même format que ToString)
    Private Function f_Ranger(ByVal p_strValeurRangee As String) As String
        Dim l_oTemoin As New ctlSaisieZoneParametrable
        l_oTemoin._eType = _eType
        l_oTemoin._strPaysTelephone = _strPaysTelephone
        l_oTemoin.Valeur = p_strValeurRangee
        Dim l_strRangee As String = l_oTemoin.ToString
        l_oTemoin.Dispose()
        Return l_strRangee
    End Function

    Private Shared Function f_Est_Coche(ByVal p_strTexte As String) As Boolean
        Select Case p_strTexte.Trim.ToUpper
            Case "1", "X", "O", "OUI", "Y", "YES", "TRUE", "VRAI"
                Return True
        End Select
        Return False
    End Function

    ' Numéro de téléphone en groupes de deux chiffres (France), tel quel ailleurs
    Private Function f_Format_Telephone(ByVal p_strNumero As String) As String
        Dim l_strChiffres As String = New String(p_strNumero.Where(Function(c) Char.IsDigit(c)).ToArray)
        If _strPaysTelephone.ToUpper <> "FR" OrElse l_strChiffres.Length <> 10 Then Return p_strNumero
        Return String.Join(" ", Enumerable.Range(0, 5).Select(Function(i) l_strChiffres.Substring(i * 2, 2)).ToArray)
    End Function

    Private Sub f_Disposer()
        lbl_Label.Width = Math.Max(0, _shtPositionGauche - 2)
        lbl_Label.Height = Me.Height
        txt_Valeur.Location = New Point(_shtPositionGauche, 0)
        txt_Valeur.Width = Math.Max(20, Me.Width - _shtPositionGauche)
    End Sub
#End Region

#Region "Evènements"
    Private Sub txt_Valeur_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Valeur.Validating
        If Me.ToString.Length <= cst_LONGUEUR_STOCKAGE Then Exit Sub
        MessageBox.Show(Me.FindForm, _strTexteLongueurChamp.Replace("%/", Environment.NewLine), lbl_Label.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        e.Cancel = True
    End Sub

    Private Sub txt_Valeur_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Valeur.Validated
        ' La valeur est réaffichée dans le format de son type
        If txt_Valeur.Text.Trim.Length > 0 Then txt_Valeur.Text = f_Texte_Affiche(Valeur)
    End Sub

    Private Sub ctlSaisieZoneParametrable_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        f_Disposer()
    End Sub
#End Region

End Class
