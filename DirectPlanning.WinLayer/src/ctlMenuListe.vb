''' <summary>
''' Menu vertical des fenêtres de configuration (frmAdvConfigRoot) : une entrée par rubrique,
''' l'entrée active est mise en évidence ; un clic sur une entrée la rend active et lève
''' ElementClick avec sa position.
''' </summary>
Public Class ctlMenuListe
    Inherits UserControl

#Region "Déclarations"
    Private _lstElements As New List(Of MenuItem)
    Private _lstLibelles As New List(Of Label)

    ' Hauteur d'une entrée du menu
    Private Const cst_HAUTEUR_ENTREE As Integer = 26

    Public Event ElementClick(ByVal p_intIndex As Integer)
#End Region

#Region "Constructeur"
    Public Sub New()
        Me.AutoScroll = True
        Me.BackColor = SystemColors.InactiveCaption
    End Sub
#End Region

#Region "Propriétés"
    ''' <summary>Entrées du menu, dans l'ordre d'affichage.</summary>
    Public ReadOnly Property ListeElement() As List(Of MenuItem)
        Get
            Return _lstElements
        End Get
    End Property
#End Region

#Region "Méthodes"
    ''' <summary>Ajoute une entrée en fin de menu et rend sa position.</summary>
    Public Function Add(ByVal p_oElement As MenuItem) As Integer
        Dim l_oLibelle As New Label

        p_oElement.Menu = Me
        _lstElements.Add(p_oElement)
        With l_oLibelle
            .AutoSize = False
            .Height = cst_HAUTEUR_ENTREE
            .Dock = DockStyle.Top
            .Padding = New Padding(8, 0, 0, 0)
            .TextAlign = ContentAlignment.MiddleLeft
            .Cursor = Cursors.Hand
            .Text = p_oElement.Text
        End With
        AddHandler l_oLibelle.Click, AddressOf f_Libelle_Click
        _lstLibelles.Add(l_oLibelle)
        Me.Controls.Add(l_oLibelle)
        ' Dock Top empile la dernière entrée ajoutée en haut : elle passe en fin d'ordre
        l_oLibelle.BringToFront()
        Actualiser()
        Return _lstElements.Count - 1
    End Function

    ''' <summary>Retire l'entrée de la position p_intIndex.</summary>
    Public Sub Remove(ByVal p_intIndex As Integer)
        If p_intIndex < 0 OrElse p_intIndex >= _lstElements.Count Then Exit Sub
        _lstElements(p_intIndex).Menu = Nothing
        _lstElements.RemoveAt(p_intIndex)
        Me.Controls.Remove(_lstLibelles(p_intIndex))
        _lstLibelles(p_intIndex).Dispose()
        _lstLibelles.RemoveAt(p_intIndex)
        Actualiser()
    End Sub

    ''' <summary>Textes et mise en évidence des entrées.</summary>
    Friend Sub Actualiser()
        For l_intIdx As Integer = 0 To _lstElements.Count - 1
            Dim l_oLibelle As Label = _lstLibelles(l_intIdx)
            l_oLibelle.Text = _lstElements(l_intIdx).Text
            If _lstElements(l_intIdx).Actif Then
                l_oLibelle.Font = New Font(Me.Font, FontStyle.Bold)
                l_oLibelle.BackColor = SystemColors.Highlight
                l_oLibelle.ForeColor = SystemColors.HighlightText
            Else
                l_oLibelle.Font = Me.Font
                l_oLibelle.BackColor = Color.Transparent
                l_oLibelle.ForeColor = Me.ForeColor
            End If
        Next
    End Sub

    ' Une seule entrée active
    Friend Sub Activer(ByVal p_oElement As MenuItem)
        For Each l_oElement As MenuItem In _lstElements
            If l_oElement IsNot p_oElement Then l_oElement.Desactiver()
        Next
    End Sub
#End Region

#Region "Evènements"
    Private Sub f_Libelle_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim l_intIndex As Integer = _lstLibelles.IndexOf(CType(sender, Label))
        If l_intIndex < 0 OrElse Not Me.Enabled Then Exit Sub
        _lstElements(l_intIndex).Actif = True
        RaiseEvent ElementClick(l_intIndex)
    End Sub
#End Region

End Class

''' <summary>
''' Entrée d'un ctlMenuListe : son texte, sa description et son état actif.
''' </summary>
Public Class MenuItem

    Private _strTexte As String
    Private _strDescription As String
    Private _blnActif As Boolean = False
    Friend Menu As ctlMenuListe

    Public Sub New(ByVal p_strTexte As String, Optional ByVal p_strDescription As String = "")
        _strTexte = p_strTexte
        _strDescription = p_strDescription
    End Sub

    Public Property Text() As String
        Get
            Return _strTexte
        End Get
        Set(ByVal value As String)
            _strTexte = value
            If Menu IsNot Nothing Then Menu.Actualiser()
        End Set
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return _strDescription
        End Get
    End Property

    ''' <summary>Entrée active du menu : activer une entrée désactive les autres.</summary>
    Public Property Actif() As Boolean
        Get
            Return _blnActif
        End Get
        Set(ByVal value As Boolean)
            _blnActif = value
            If Menu IsNot Nothing Then
                If value Then Menu.Activer(Me)
                Menu.Actualiser()
            End If
        End Set
    End Property

    Friend Sub Desactiver()
        _blnActif = False
    End Sub

End Class
