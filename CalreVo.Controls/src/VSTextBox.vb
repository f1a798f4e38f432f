Imports System.ComponentModel

''' <summary>
''' Boîte de saisie avec libellé et boutons. En type texte, toute saisie est valable ; en type
''' numérique (Numerique, Entier), la saisie est lue comme un nombre, bornée par MinValue et
''' MaxValue, arrondie à DecimalDigits décimales (Numerique) et remise en forme, avec un
''' séparateur de milliers si ThousandsVisible. ZeroValue dit si zéro s'affiche, s'affiche vide ou
''' est refusé. Une unité (RightUnit) peut suivre la boîte.
''' </summary>
Public Class VSTextBox
    Inherits VSBaseBox

#Region "Déclarations"

    ''' <summary>
    ''' Au-delà de ce nombre de caractères, l'info-bulle d'une boîte trop étroite montre
    ''' Msg_Overflow au lieu du texte.
    ''' </summary>
    Private Const c_intLongueurMaxInfoBulle As Integer = 1000

    Private _strRightUnit As String = ""
    Private _oInfoBulle As New ToolTip

#End Region

#Region "Messages"

    ' Textes partagés par toutes les boîtes ; claWinMain les traduit au démarrage.
    <Browsable(False)> Public Shared Property Msg_IncorrectValue As String = "Valeur incorrecte."

    ''' <summary>
    ''' %1 et %2 y prennent les bornes.
    ''' </summary>
    <Browsable(False)> Public Shared Property Msg_MinMax As String = "La valeur doit être comprise entre %1 et %2."

    <Browsable(False)> Public Shared Property Msg_Copy As String = "Copier"

    <Browsable(False)> Public Shared Property Msg_Overflow As String = "Le texte est trop long pour être affiché"

#End Region

#Region "Propriétés"

    <Category("Données"), DefaultValue(GetType(eTextBoxDataType), "Texte"), Description("Type de la valeur saisie.")> _
    Public Property BoxDataType As eTextBoxDataType = eTextBoxDataType.Texte

    <Category("Données"), DefaultValue(0L), Description("Plus petite valeur acceptée (type numérique).")> _
    Public Property MinValue As Long = 0

    <Category("Données"), Description("Plus grande valeur acceptée (type numérique).")> _
    Public Property MaxValue As Long = Integer.MaxValue

    <Category("Données"), DefaultValue(GetType(eTextBoxZero), "Affiche"), Description("Traitement de la valeur zéro.")> _
    Public Property ZeroValue As eTextBoxZero = eTextBoxZero.Affiche

    <Category("Données"), DefaultValue(2), Description("Nombre de décimales d'une valeur numérique.")> _
    Public Property DecimalDigits As Integer = 2

    <Category("Données"), DefaultValue(False), Description("Indique si les milliers sont séparés.")> _
    Public Property ThousandsVisible As Boolean = False

    <Category("Box"), DefaultValue(""), Description("Unité affichée à droite de la boite.")> _
    Public Property RightUnit() As String
        Get
            Return _strRightUnit
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            _strRightUnit = Value
            Me.PerformLayout()
        End Set
    End Property

    ''' <summary>
    ''' Valeur numérique de la boîte (0 si elle est vide ou ne contient pas un nombre). Affectée,
    ''' elle est mise en forme selon le type, DecimalDigits, ThousandsVisible et ZeroValue.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Value() As Decimal
        Get
            Dim w_decValeur As Decimal
            If VSNombre.f_Lire(Me.BoxText, w_decValeur) Then Return w_decValeur
            Return 0
        End Get
        Set(ByVal Value As Decimal)
            Me.BoxText = f_Formater_Nombre(Value)
        End Set
    End Property

    ''' <summary>
    ''' Décimales affichées : DecimalDigits pour le type Numerique, aucune sinon.
    ''' </summary>
    Private Function f_Decimales() As Integer
        If Me.BoxDataType = eTextBoxDataType.Numerique Then Return Me.DecimalDigits
        Return 0
    End Function

#End Region

#Region "Méthodes Publiques"

    Public Sub SetValue(ByVal p_intValeur As Integer)
        Me.Value = p_intValeur
    End Sub

    ''' <summary>
    ''' Partie entière de Value.
    ''' </summary>
    Public Function GetIntegerValue() As Integer
        Return CInt(Decimal.Truncate(Me.Value))
    End Function

#End Region

#Region "Lecture et mise en forme des nombres"

    ''' <summary>
    ''' Écrit une valeur selon le type et DecimalDigits ; zéro s'écrit vide si ZeroValue le cache.
    ''' </summary>
    Private Function f_Formater_Nombre(ByVal p_decValeur As Decimal) As String
        If p_decValeur = 0 AndAlso Me.ZeroValue = eTextBoxZero.ZeroEmpty Then Return ""
        Return VSNombre.f_Formater(p_decValeur, f_Decimales, Me.ThousandsVisible)
    End Function

#End Region

#Region "Validation"

    ''' <summary>
    ''' Type texte : toute saisie est valable. Type numérique : une saisie vide vaut 0 (et reste
    ''' vide si ZeroValue interdit zéro) ; sinon le nombre doit se lire, être entier pour le type Entier,
    ''' tenir entre MinValue et MaxValue et ne pas être un zéro interdit. La boîte reprend le
    ''' nombre mis en forme ; p_Value reçoit la valeur (Decimal).
    ''' </summary>
    Protected Overrides Function f_Valider_Saisie(ByVal p_Text As String, ByRef p_Value As Object) As Boolean
        If Me.BoxDataType = eTextBoxDataType.Texte Then Return MyBase.f_Valider_Saisie(p_Text, p_Value)
        Dim w_strTexte As String = p_Text.Trim
        Dim w_decValeur As Decimal = 0
        If w_strTexte.Length = 0 Then
            ' Zéro interdit : seul un zéro saisi est refusé, la boîte peut rester vide
            If Me.ZeroValue = eTextBoxZero.VSZERO_INTERDIT Then
                p_Value = w_decValeur
                Return True
            End If
        Else
            If Not VSNombre.f_Lire(w_strTexte, w_decValeur) _
               OrElse (Me.BoxDataType = eTextBoxDataType.Entier AndAlso w_decValeur <> Decimal.Truncate(w_decValeur)) Then
                Me.f_Afficher_Message(Msg_IncorrectValue)
                Return False
            End If
            w_decValeur = Math.Round(w_decValeur, f_Decimales)
            If w_decValeur < Me.MinValue OrElse w_decValeur > Me.MaxValue Then
                Me.f_Afficher_Message(Msg_MinMax.Replace("%1", Me.MinValue.ToString).Replace("%2", Me.MaxValue.ToString))
                Return False
            End If
            If w_decValeur = 0 AndAlso Me.ZeroValue = eTextBoxZero.VSZERO_INTERDIT Then
                Me.f_Afficher_Message(Msg_IncorrectValue)
                Return False
            End If
        End If
        Me.BoxText = f_Formater_Nombre(w_decValeur)
        p_Value = w_decValeur
        Return True
    End Function

#End Region

#Region "Unité et info-bulle"

    Protected Overrides Function f_Texte_Droite() As String
        Return _strRightUnit
    End Function

    ''' <summary>
    ''' Sans ToolTipTexte, une boîte trop étroite pour son texte le montre en info-bulle, ou
    ''' Msg_Overflow s'il est trop long.
    ''' </summary>
    Private Sub TextBox1_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.MouseHover
        If Me.ToolTipTexte.Length > 0 OrElse Me.TextBox1.Multiline Then Exit Sub
        Dim w_strTexte As String = Me.BoxText
        If TextRenderer.MeasureText(w_strTexte, Me.TextBox1.Font).Width <= Me.TextBox1.ClientSize.Width Then
            _oInfoBulle.SetToolTip(Me.TextBox1, "")
        ElseIf w_strTexte.Length > c_intLongueurMaxInfoBulle Then
            _oInfoBulle.SetToolTip(Me.TextBox1, Msg_Overflow)
        Else
            _oInfoBulle.SetToolTip(Me.TextBox1, w_strTexte)
        End If
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then _oInfoBulle.Dispose()
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
