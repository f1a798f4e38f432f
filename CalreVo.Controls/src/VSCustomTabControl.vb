Imports System.ComponentModel

''' <summary>
''' Contrôle à onglets dessiné par lui-même : TabStyle choisit la forme des titres (Standard
''' encadrés, Plat sans cadre), ColorTabManager leurs couleurs (Systeme ou Office). Le titre d'un
''' VSCustomTabPage prend sa CouleurSpecifique et, à l'état Information, une marque ronde.
''' </summary>
Public Class VSCustomTabControl
    Inherits System.Windows.Forms.TabControl

#Region "Enumérations"

    ''' <summary>
    ''' Forme des titres d'onglets ; les autres noms sont des alias.
    ''' </summary>
    Public Enum eTabStyle
        ''' <summary>Titres encadrés.</summary>
        Standard = 0
        ''' <summary>Titres sans cadre.</summary>
        Plat = 1

        ' Alias
        [Default] = Standard
        eStyleStandard = Standard
        XP = Standard
        VisualStudio = Plat
        LotusNotes = Plat
        THEME_3 = Plat
    End Enum

    ''' <summary>
    ''' Couleurs des titres d'onglets ; les autres noms sont des alias.
    ''' </summary>
    Public Enum eTabColorManager
        ''' <summary>Couleurs du système.</summary>
        Systeme = 0
        ''' <summary>Tons bleus, l'onglet actif en orangé.</summary>
        Office = 1

        ' Alias
        [Default] = Systeme
        WINDOWS = Systeme
        eStyleOffice2003 = Office
        Office_2007 = Office
        TimeLine = Office
        LotusNotes = Office
    End Enum

#End Region

#Region "Déclarations"

    ''' <summary>
    ''' Diamètre de la marque d'un onglet à l'état Information.
    ''' </summary>
    Private Const c_intMarque As Integer = 7

    Private _eTabStyle As eTabStyle = eTabStyle.Standard
    Private _eColorTabManager As eTabColorManager = eTabColorManager.Systeme

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
        Me.DrawMode = TabDrawMode.OwnerDrawFixed
    End Sub

#End Region

#Region "Propriétés"

    <Category("Apparence"), DefaultValue(GetType(eTabStyle), "Standard"), Description("Forme des titres d'onglets.")> _
    Public Property TabStyle() As eTabStyle
        Get
            Return _eTabStyle
        End Get
        Set(ByVal Value As eTabStyle)
            _eTabStyle = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("Apparence"), DefaultValue(GetType(eTabColorManager), "Systeme"), Description("Couleurs des titres d'onglets.")> _
    Public Property ColorTabManager() As eTabColorManager
        Get
            Return _eColorTabManager
        End Get
        Set(ByVal Value As eTabColorManager)
            _eColorTabManager = Value
            Me.Invalidate()
        End Set
    End Property

#End Region

#Region "Evènements"

    ''' <summary>
    ''' Un VSCustomTabPage ajouté pour la première fois retient sa place.
    ''' </summary>
    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        MyBase.OnControlAdded(e)
        Dim w_Page As VSCustomTabPage = TryCast(e.Control, VSCustomTabPage)
        If w_Page IsNot Nothing AndAlso w_Page.OriginalIndex < 0 Then w_Page.OriginalIndex = Me.Controls.GetChildIndex(w_Page)
    End Sub

#End Region

#Region "Dessin du control"

    ''' <summary>
    ''' Couleur de fond du titre d'un onglet : sa CouleurSpecifique (sauf vide ou blanche), sinon
    ''' celle de la palette pour un onglet actif ou non.
    ''' </summary>
    Private Function f_Couleur_Titre(ByVal p_Page As TabPage, ByVal p_blnActif As Boolean) As Color
        Dim w_Page As VSCustomTabPage = TryCast(p_Page, VSCustomTabPage)
        If w_Page IsNot Nothing AndAlso Not w_Page.CouleurSpecifique.IsEmpty AndAlso w_Page.CouleurSpecifique.ToArgb <> Color.White.ToArgb Then
            Return w_Page.CouleurSpecifique
        End If
        If _eColorTabManager = eTabColorManager.Office Then
            Return If(p_blnActif, Color.FromArgb(255, 213, 140), Color.FromArgb(196, 219, 255))
        End If
        Return If(p_blnActif, SystemColors.Window, SystemColors.Control)
    End Function

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        MyBase.OnDrawItem(e)
        If e.Index < 0 OrElse e.Index >= Me.TabPages.Count Then Exit Sub
        Dim w_Page As TabPage = Me.TabPages(e.Index)
        Dim w_blnActif As Boolean = (e.Index = Me.SelectedIndex)
        Dim w_Rect As Rectangle = e.Bounds
        Using w_Fond As New SolidBrush(f_Couleur_Titre(w_Page, w_blnActif))
            e.Graphics.FillRectangle(w_Fond, w_Rect)
        End Using
        If _eTabStyle = eTabStyle.Standard Then
            ControlPaint.DrawBorder(e.Graphics, w_Rect, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End If
        Dim w_VSPage As VSCustomTabPage = TryCast(w_Page, VSCustomTabPage)
        If w_VSPage IsNot Nothing AndAlso w_VSPage.TabState = VSCustomTabPage.eTabState.Information Then
            ' La marque se place à droite du titre, qui se décale d'autant.
            Dim w_Marque As New Rectangle(w_Rect.Right - c_intMarque - 4, w_Rect.Top + (w_Rect.Height - c_intMarque) \ 2, c_intMarque, c_intMarque)
            e.Graphics.FillEllipse(Brushes.OrangeRed, w_Marque)
            w_Rect.Width -= c_intMarque + 4
        End If
        Dim w_Font As Font = If(w_blnActif, New Font(e.Font, FontStyle.Bold), e.Font)
        TextRenderer.DrawText(e.Graphics, w_Page.Text, w_Font, w_Rect, If(w_Page.Enabled, SystemColors.ControlText, SystemColors.GrayText), _
                              TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis)
        If w_blnActif Then w_Font.Dispose()
    End Sub

#End Region

End Class
