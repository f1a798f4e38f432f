Imports CalreVo.Kernel
Imports DirectPlanning.AppLayer

''' <summary>
''' Configuration d'une zone paramétrable (n° Numero_Zone) : son nom (Text) et son type de zone
''' (TypeDeZone). Changer le type, ou effacer le nom, d'une zone qui contient des données efface
''' ces données : le contrôle demande d'abord à son conteneur si la zone en contient
''' (Controle_Donnees_ZoneParametrable, e.Cancel = zone vide), puis la confirmation à
''' l'utilisateur.
''' </summary>
Public Class ctlZoneParametrable
    Inherits UserControl

#Region "Déclarations"
    Private WithEvents lbl_NomZone As Label
    Private WithEvents txt_Nom As TextBox
    Private WithEvents lbl_Type As Label
    Private WithEvents cbo_Type As ComboBox

    Private _oBag As claBag
    Private _intNumeroZone As Integer = 0
    Private _strLabelNomZone As String = "Zone configurable %1"
    Private _intTextWidth As Integer = 400
    Private _intComboWidth As Integer = 177
    Private _oValeurInitiale As Object
    Private _eTypePrecedent As eNumTypeZone
    Private _blnChangementEnCours As Boolean = False

    Public Event Controle_Donnees_ZoneParametrable(ByRef sender As Object, ByVal p_Numero_Zone As Integer, ByRef e As EventConfigConfirmation)
#End Region

#Region "Constructeur"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        f_Remplir_Types()
    End Sub

    Private Sub InitializeComponent()
        Me.lbl_NomZone = New Label
        Me.txt_Nom = New TextBox
        Me.lbl_Type = New Label
        Me.cbo_Type = New ComboBox
        Me.SuspendLayout()
        Me.lbl_NomZone.AutoEllipsis = True
        Me.lbl_NomZone.Location = New Point(0, 3)
        Me.lbl_NomZone.Name = "lbl_NomZone"
        Me.lbl_NomZone.TextAlign = ContentAlignment.MiddleLeft
        Me.txt_Nom.Name = "txt_Nom"
        Me.txt_Nom.MaxLength = 100
        Me.txt_Nom.TabIndex = 0
        Me.lbl_Type.AutoEllipsis = True
        Me.lbl_Type.Name = "lbl_Type"
        Me.lbl_Type.Text = "de type"
        Me.lbl_Type.TextAlign = ContentAlignment.MiddleLeft
        Me.cbo_Type.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cbo_Type.Name = "cbo_Type"
        Me.cbo_Type.TabIndex = 1
        Me.Controls.Add(Me.lbl_NomZone)
        Me.Controls.Add(Me.txt_Nom)
        Me.Controls.Add(Me.lbl_Type)
        Me.Controls.Add(Me.cbo_Type)
        Me.Name = "ctlZoneParametrable"
        Me.Size = New Size(593, 24)
        Me.ResumeLayout(False)
        TextBoxWidth = 200
        ComboBoxWidth = 130
    End Sub
#End Region

#Region "Propriétés"
    Public Property Numero_Zone() As Integer
        Get
            Return _intNumeroZone
        End Get
        Set(ByVal value As Integer)
            _intNumeroZone = value
            f_Afficher_Libelle()
        End Set
    End Property

    ''' <summary>Libellé de la zone ; %1 y prend le numéro de la zone.</summary>
    Public Property LabelNomZone() As String
        Get
            Return _strLabelNomZone
        End Get
        Set(ByVal value As String)
            _strLabelNomZone = value
            f_Afficher_Libelle()
        End Set
    End Property

    Public Property LabelTypeDeZone() As String
        Get
            Return lbl_Type.Text
        End Get
        Set(ByVal value As String)
            lbl_Type.Text = value
        End Set
    End Property

    ''' <summary>Nom donné à la zone.</summary>
    <System.ComponentModel.Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return txt_Nom.Text
        End Get
        Set(ByVal value As String)
            txt_Nom.Text = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>Type de la zone.</summary>
    Public Property TypeDeZone() As eNumTypeZone
        Get
            If cbo_Type.SelectedItem Is Nothing Then Return eNumTypeZone.TEXTE
            Return CType(cbo_Type.SelectedItem, claTypeZone).Type
        End Get
        Set(ByVal value As eNumTypeZone)
            _blnChangementEnCours = True
            For Each l_oItem As claTypeZone In cbo_Type.Items
                If l_oItem.Type = value Then cbo_Type.SelectedItem = l_oItem
            Next
            _eTypePrecedent = TypeDeZone
            _blnChangementEnCours = False
        End Set
    End Property

    ''' <summary>Nom de la zone au chargement.</summary>
    Public Property Valeur_Initiale() As Object
        Get
            Return _oValeurInitiale
        End Get
        Set(ByVal value As Object)
            _oValeurInitiale = value
        End Set
    End Property

    Public Property Maxlength() As Integer
        Get
            Return txt_Nom.MaxLength
        End Get
        Set(ByVal value As Integer)
            txt_Nom.MaxLength = value
        End Set
    End Property

    ''' <summary>Largeur du libellé et de la zone de nom.</summary>
    Public Property TextWidth() As Integer
        Get
            Return _intTextWidth
        End Get
        Set(ByVal value As Integer)
            _intTextWidth = value
            f_Disposer()
        End Set
    End Property

    ''' <summary>Largeur de la zone de nom.</summary>
    Public Property TextBoxWidth() As Integer
        Get
            Return txt_Nom.Width
        End Get
        Set(ByVal value As Integer)
            txt_Nom.Width = value
            f_Disposer()
        End Set
    End Property

    ''' <summary>Largeur du libellé du type et de la liste des types.</summary>
    Public Property ComboWidth() As Integer
        Get
            Return _intComboWidth
        End Get
        Set(ByVal value As Integer)
            _intComboWidth = value
            f_Disposer()
        End Set
    End Property

    ''' <summary>Largeur de la liste des types.</summary>
    Public Property ComboBoxWidth() As Integer
        Get
            Return cbo_Type.Width
        End Get
        Set(ByVal value As Integer)
            cbo_Type.Width = value
            f_Disposer()
        End Set
    End Property
#End Region

#Region "Méthodes"
    ''' <summary>Libellés localisés et types proposés.</summary>
    Public Sub Controle_Initialiser(ByVal p_oBag As claBag)
        Dim l_eType As eNumTypeZone = TypeDeZone

        _oBag = p_oBag
        lbl_Type.Text = _oBag.Local.GetText(My.Resources.ID_RES, "_#1195", lbl_Type.Text)
        f_Remplir_Types()
        TypeDeZone = l_eType
        f_Afficher_Libelle()
    End Sub

    ''' <summary>
    ''' Vrai si les données de la zone doivent être effacées : son type n'est plus p_eAncienType, ou
    ''' son nom a été effacé.
    ''' </summary>
    Public Function RAZZoneParametrable(ByVal p_eAncienType As eNumTypeZone) As Boolean
        If TypeDeZone <> p_eAncienType Then Return True
        Dim l_strInitial As String = If(_oValeurInitiale Is Nothing OrElse IsDBNull(_oValeurInitiale), String.Empty, CStr(_oValeurInitiale))
        Return l_strInitial.Trim.Length > 0 AndAlso txt_Nom.Text.Trim.Length = 0
    End Function

    ' Types de zone proposés : un par type défini
    Private Sub f_Remplir_Types()
        cbo_Type.Items.Clear()
        For Each l_eType As eNumTypeZone In [Enum].GetValues(GetType(eNumTypeZone))
            If Not f_Contient(l_eType) Then cbo_Type.Items.Add(New claTypeZone(l_eType, f_Libelle_Type(l_eType)))
        Next
        If cbo_Type.Items.Count > 0 Then cbo_Type.SelectedIndex = 0
    End Sub

    Private Function f_Contient(ByVal p_eType As eNumTypeZone) As Boolean
        For Each l_oItem As claTypeZone In cbo_Type.Items
            If l_oItem.Type = p_eType Then Return True
        Next
        Return False
    End Function

    ' Libellé d'un type de zone : sa description
    Private Function f_Libelle_Type(ByVal p_eType As eNumTypeZone) As String
        Dim l_strLibelle As String = claEnumAcces.GetDescription(p_eType)
        If _oBag Is Nothing Then Return l_strLibelle
        Return _oBag.Local.GetText(My.Resources.ID_RES, claEnumAcces.GetCodeLocalisation(p_eType), l_strLibelle)
    End Function

    Private Sub f_Afficher_Libelle()
        lbl_NomZone.Text = _strLabelNomZone.Replace("%1", _intNumeroZone.ToString)
    End Sub

    ' Disposition : libellé et nom sur TextWidth, libellé du type et liste sur ComboWidth
    Private Sub f_Disposer()
        lbl_NomZone.Width = Math.Max(0, _intTextWidth - txt_Nom.Width - 4)
        txt_Nom.Location = New Point(lbl_NomZone.Width + 2, 2)
        lbl_Type.Location = New Point(_intTextWidth + 2, 3)
        lbl_Type.Width = Math.Max(0, _intComboWidth - cbo_Type.Width - 4)
        cbo_Type.Location = New Point(lbl_Type.Right + 2, 1)
        lbl_NomZone.Height = txt_Nom.Height
        lbl_Type.Height = txt_Nom.Height
    End Sub

    ''' <summary>
    ''' Vrai si l'effacement des données de la zone est accepté : zone vide d'après le conteneur,
    ''' ou confirmation de l'utilisateur.
    ''' </summary>
    Private Function f_Confirmer_Effacement() As Boolean
        Dim l_oArgs As New EventConfigConfirmation
        Dim l_oSender As Object = Me

        l_oArgs.Objet = Me
        l_oArgs.Numero = _intNumeroZone
        l_oArgs.TypeConfirmation = eTypeConfirmation.Supprimer_Zone_Parametrable
        RaiseEvent Controle_Donnees_ZoneParametrable(l_oSender, _intNumeroZone, l_oArgs)
        If l_oArgs.Cancel Then Return True

        Dim l_strMessage As String = "Les données saisies dans la zone %1 seront effacées. Voulez-vous continuer ?"
        If _oBag IsNot Nothing Then l_strMessage = _oBag.Local.GetText(My.Resources.ID_RES, "_#1196", l_strMessage, _intNumeroZone)
        Return MessageBox.Show(Me.FindForm, l_strMessage.Replace("%1", _intNumeroZone.ToString), lbl_NomZone.Text, _
                               MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes
    End Function
#End Region

#Region "Evènements"
    Private Sub cbo_Type_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cbo_Type.SelectionChangeCommitted
        If _blnChangementEnCours Then Exit Sub
        If TypeDeZone = _eTypePrecedent Then Exit Sub
        If f_Confirmer_Effacement() Then
            _eTypePrecedent = TypeDeZone
        Else
            TypeDeZone = _eTypePrecedent
        End If
    End Sub

    Private Sub txt_Nom_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Nom.Validating
        Dim l_strInitial As String = If(_oValeurInitiale Is Nothing OrElse IsDBNull(_oValeurInitiale), String.Empty, CStr(_oValeurInitiale))
        If txt_Nom.Text.Trim.Length > 0 OrElse l_strInitial.Trim.Length = 0 Then Exit Sub
        ' Nom effacé : la zone disparaît avec ses données
        If Not f_Confirmer_Effacement() Then txt_Nom.Text = l_strInitial
    End Sub

#End Region

    ''' <summary>Type de zone proposé dans la liste des types.</summary>
    Private Class claTypeZone
        Public ReadOnly Type As eNumTypeZone
        Private ReadOnly _strLibelle As String

        Public Sub New(ByVal p_eType As eNumTypeZone, ByVal p_strLibelle As String)
            Type = p_eType
            _strLibelle = p_strLibelle
        End Sub

        Public Overrides Function ToString() As String
            Return _strLibelle
        End Function
    End Class

End Class
