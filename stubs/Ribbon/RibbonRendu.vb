' Part of the stand-in for the third-party Ribbon control: the colours, sizes and drawing
' shared by the ribbon, its items and its drop-down menus.
Imports System.Drawing.Drawing2D

Namespace System.Windows.Forms

    Friend NotInheritable Class RibbonRendu

#Region "Constantes"

        Friend Const HauteurLigne As Integer = 22
        Friend Const GrandeImage As Integer = 32
        Friend Const PetiteImage As Integer = 16
        Friend Const LargeurFleche As Integer = 12

        Friend Shared ReadOnly CouleurFond As Color = Color.FromArgb(223, 233, 245)
        Friend Shared ReadOnly CouleurPanneau As Color = Color.FromArgb(235, 242, 250)
        Friend Shared ReadOnly CouleurBord As Color = Color.FromArgb(160, 185, 215)
        Friend Shared ReadOnly CouleurSurvol As Color = Color.FromArgb(255, 231, 162)
        Friend Shared ReadOnly CouleurCoche As Color = Color.FromArgb(255, 200, 120)
        Friend Shared ReadOnly CouleurHighLight As Color = Color.FromArgb(255, 160, 60)
        Friend Shared ReadOnly CouleurTexte As Color = Color.FromArgb(21, 66, 139)
        Friend Shared ReadOnly CouleurInactif As Color = Color.FromArgb(150, 150, 150)

#End Region

#Region "Mesures"

        Friend Shared Function f_LargeurTexte(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_strTexte As String) As Integer
            If String.IsNullOrEmpty(p_strTexte) Then Return 0
            Return CInt(Math.Ceiling(p_oGraphics.MeasureString(p_strTexte, p_oFont).Width))
        End Function

        ''' <summary>
        ''' Size of a button-like item in mode p_eMode; a Large item's height (0) is the panel's.
        ''' </summary>
        Friend Shared Function f_TailleBouton(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_strTexte As String, ByVal p_eMode As RibbonElementSizeMode, ByVal p_blnFleche As Boolean) As Size
            Dim l_intFleche As Integer = If(p_blnFleche, LargeurFleche, 0)
            Select Case p_eMode
                Case RibbonElementSizeMode.Large
                    Return New Size(Math.Max(GrandeImage + 10, f_LargeurTexte(p_oGraphics, p_oFont, p_strTexte) + 10) + If(p_blnFleche, 4, 0), 0)
                Case RibbonElementSizeMode.Medium
                    Dim l_intTexte As Integer = f_LargeurTexte(p_oGraphics, p_oFont, p_strTexte)
                    Return New Size(6 + PetiteImage + If(l_intTexte > 0, 4 + l_intTexte, 0) + 4 + l_intFleche, HauteurLigne)
                Case Else
                    Return New Size(6 + PetiteImage + 2 + l_intFleche, HauteurLigne)
            End Select
        End Function

#End Region

#Region "Dessin"

        ''' <summary>Background of an item according to its state.</summary>
        Friend Shared Sub f_DessinerFondEtat(ByVal p_oGraphics As Graphics, ByVal p_rct As Rectangle, ByVal p_oItem As RibbonItem, ByVal p_blnCoche As Boolean)
            Dim l_oCouleur As Color = Color.Empty
            If p_oItem.HighLight Then
                l_oCouleur = CouleurHighLight
            ElseIf p_blnCoche Then
                l_oCouleur = CouleurCoche
            ElseIf p_oItem.Survole AndAlso p_oItem.Actif Then
                l_oCouleur = CouleurSurvol
            End If
            If l_oCouleur.IsEmpty Then Exit Sub
            Using l_oPinceau As New SolidBrush(l_oCouleur), l_oStylo As New Pen(ControlPaint.Dark(l_oCouleur, 0.05F))
                p_oGraphics.FillRectangle(l_oPinceau, p_rct.X, p_rct.Y, p_rct.Width - 1, p_rct.Height - 1)
                p_oGraphics.DrawRectangle(l_oStylo, p_rct.X, p_rct.Y, p_rct.Width - 1, p_rct.Height - 1)
            End Using
        End Sub

        Friend Shared Sub f_DessinerImage(ByVal p_oGraphics As Graphics, ByVal p_oImage As Image, ByVal p_rct As Rectangle, ByVal p_blnActif As Boolean)
            If p_oImage Is Nothing Then Exit Sub
            If p_blnActif Then
                p_oGraphics.DrawImage(p_oImage, p_rct)
            Else
                ControlPaint.DrawImageDisabled(p_oGraphics, New Bitmap(p_oImage, p_rct.Size), p_rct.X, p_rct.Y, Color.Transparent)
            End If
        End Sub

        Friend Shared Sub f_DessinerTexte(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_strTexte As String, ByVal p_rct As Rectangle, ByVal p_blnActif As Boolean, ByVal p_eFormat As TextFormatFlags)
            If String.IsNullOrEmpty(p_strTexte) Then Exit Sub
            TextRenderer.DrawText(p_oGraphics, p_strTexte, p_oFont, p_rct, If(p_blnActif, CouleurTexte, CouleurInactif), p_eFormat Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
        End Sub

        ''' <summary>A small triangle pointing to p_eDirection, centred in p_rct.</summary>
        Friend Shared Sub f_DessinerFleche(ByVal p_oGraphics As Graphics, ByVal p_rct As Rectangle, ByVal p_eDirection As RibbonArrowDirection, ByVal p_oTaille As Size)
            Dim l_intL As Integer = Math.Max(3, p_oTaille.Width)
            Dim l_intH As Integer = Math.Max(2, p_oTaille.Height)
            Dim l_intX As Integer = p_rct.X + p_rct.Width \ 2
            Dim l_intY As Integer = p_rct.Y + p_rct.Height \ 2
            Dim l_tPoints() As Point
            Select Case p_eDirection
                Case RibbonArrowDirection.Up
                    l_tPoints = {New Point(l_intX - l_intL \ 2, l_intY + l_intH \ 2), New Point(l_intX + l_intL \ 2 + 1, l_intY + l_intH \ 2), New Point(l_intX, l_intY - l_intH \ 2 - 1)}
                Case RibbonArrowDirection.Left
                    l_tPoints = {New Point(l_intX + l_intH \ 2, l_intY - l_intL \ 2), New Point(l_intX + l_intH \ 2, l_intY + l_intL \ 2 + 1), New Point(l_intX - l_intH \ 2 - 1, l_intY)}
                Case RibbonArrowDirection.Right
                    l_tPoints = {New Point(l_intX - l_intH \ 2, l_intY - l_intL \ 2), New Point(l_intX - l_intH \ 2, l_intY + l_intL \ 2 + 1), New Point(l_intX + l_intH \ 2 + 1, l_intY)}
                Case Else
                    l_tPoints = {New Point(l_intX - l_intL \ 2, l_intY - l_intH \ 2), New Point(l_intX + l_intL \ 2 + 1, l_intY - l_intH \ 2), New Point(l_intX, l_intY + l_intH \ 2 + 1)}
            End Select
            Using l_oPinceau As New SolidBrush(CouleurTexte)
                p_oGraphics.FillPolygon(l_oPinceau, l_tPoints)
            End Using
        End Sub

        ''' <summary>
        ''' Draws a button-like item in its Bounds: state background, image (large or small
        ''' according to its mode), text and, when p_blnFleche, its drop-down arrow.
        ''' </summary>
        Friend Shared Sub f_DessinerBouton(ByVal p_oGraphics As Graphics, ByVal p_oFont As Font, ByVal p_oItem As RibbonItem, ByVal p_oPetite As Image, ByVal p_oGrande As Image, ByVal p_blnCoche As Boolean, ByVal p_blnFleche As Boolean, ByVal p_oBouton As RibbonButton)
            Dim l_rct As Rectangle = p_oItem.Bounds
            Dim l_blnVertical As Boolean = p_oBouton IsNot Nothing AndAlso p_oBouton.Style = RibbonButtonStyle.FlipText
            f_DessinerFondEtat(p_oGraphics, l_rct, p_oItem, p_blnCoche)
            If p_oItem.ModeCourant = RibbonElementSizeMode.Large Then
                Dim l_oImage As Image = If(p_oGrande, p_oPetite)
                f_DessinerImage(p_oGraphics, l_oImage, New Rectangle(l_rct.X + (l_rct.Width - GrandeImage) \ 2, l_rct.Y + 3, GrandeImage, GrandeImage), p_oItem.Actif)
                Dim l_rctTexte As New Rectangle(l_rct.X + 1, l_rct.Y + GrandeImage + 5, l_rct.Width - 2, l_rct.Height - GrandeImage - 6 - If(p_blnFleche, 8, 0))
                f_DessinerTexte(p_oGraphics, p_oFont, p_oItem.Text, l_rctTexte, p_oItem.Actif, TextFormatFlags.HorizontalCenter Or TextFormatFlags.Top Or TextFormatFlags.WordBreak)
                If p_blnFleche Then f_DessinerFleche(p_oGraphics, New Rectangle(l_rct.X, l_rct.Bottom - 10, l_rct.Width, 8), p_oBouton.DropDownArrowDirection, p_oBouton.DropDownArrowSize)
            Else
                Dim l_oImage As Image = If(p_oPetite, p_oGrande)
                f_DessinerImage(p_oGraphics, l_oImage, New Rectangle(l_rct.X + 3, l_rct.Y + (l_rct.Height - PetiteImage) \ 2, PetiteImage, PetiteImage), p_oItem.Actif)
                Dim l_intFleche As Integer = If(p_blnFleche, LargeurFleche, 0)
                If p_oItem.ModeCourant = RibbonElementSizeMode.Medium Then
                    Dim l_rctTexte As New Rectangle(l_rct.X + 3 + PetiteImage + 4, l_rct.Y, l_rct.Width - PetiteImage - 7 - l_intFleche, l_rct.Height)
                    If l_blnVertical Then
                        Using l_oFormat As New StringFormat(StringFormatFlags.DirectionVertical), l_oPinceau As New SolidBrush(If(p_oItem.Actif, CouleurTexte, CouleurInactif))
                            p_oGraphics.DrawString(p_oItem.Text, p_oFont, l_oPinceau, l_rctTexte, l_oFormat)
                        End Using
                    Else
                        f_DessinerTexte(p_oGraphics, p_oFont, p_oItem.Text, l_rctTexte, p_oItem.Actif, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
                    End If
                End If
                If p_blnFleche Then f_DessinerFleche(p_oGraphics, New Rectangle(l_rct.Right - LargeurFleche, l_rct.Y, LargeurFleche, l_rct.Height), p_oBouton.DropDownArrowDirection, p_oBouton.DropDownArrowSize)
            End If
        End Sub

#End Region

#Region "Menus déroulants"

        ''' <summary>
        ''' Fills p_colMenu with one entry per visible item of p_colItems, in the order of their
        ''' PositionSectionMenu: separators become separators (or a title when they have a text),
        ''' buttons with drop-down items become sub-menus; choosing an entry calls p_oChoix.
        ''' </summary>
        Friend Shared Sub f_RemplirMenu(ByVal p_colMenu As ToolStripItemCollection, ByVal p_colItems As IEnumerable(Of RibbonItem), ByVal p_oChoix As Action(Of RibbonItem), ByVal p_oCoche As Func(Of RibbonItem, Boolean))
            For Each l_oItem As RibbonItem In p_colItems.OrderBy(Function(i) i.PositionSectionMenu).ToList()
                If Not l_oItem.Visible Then Continue For
                If TypeOf l_oItem Is RibbonSeparator Then
                    If String.IsNullOrEmpty(l_oItem.Text) Then
                        p_colMenu.Add(New ToolStripSeparator())
                    Else
                        Dim l_oTitre As New ToolStripLabel(l_oItem.Text)
                        l_oTitre.Font = New Font(SystemFonts.MenuFont, FontStyle.Bold)
                        p_colMenu.Add(l_oTitre)
                    End If
                    Continue For
                End If
                Dim l_oEntree As New ToolStripMenuItem(l_oItem.Text, l_oItem.PetiteImage)
                l_oEntree.Enabled = l_oItem.Enabled
                l_oEntree.Checked = p_oCoche(l_oItem)
                l_oEntree.ToolTipText = l_oItem.ToolTip
                l_oEntree.Tag = l_oItem
                Dim l_oBouton As RibbonButton = TryCast(l_oItem, RibbonButton)
                If l_oBouton IsNot Nothing AndAlso l_oBouton.DropDownItems.Count > 0 Then
                    f_RemplirMenu(l_oEntree.DropDownItems, l_oBouton.DropDownItems, AddressOf f_CliquerDepuisMenu, AddressOf f_EstCoche)
                Else
                    Dim l_oCible As RibbonItem = l_oItem
                    AddHandler l_oEntree.Click, Sub(sender, e) p_oChoix(l_oCible)
                End If
                p_colMenu.Add(l_oEntree)
            Next
        End Sub

        Friend Shared Sub f_CliquerDepuisMenu(ByVal p_oItem As RibbonItem)
            p_oItem.f_Cliquer(Nothing)
        End Sub

        Friend Shared Function f_EstCoche(ByVal p_oItem As RibbonItem) As Boolean
            Dim l_oBouton As RibbonButton = TryCast(p_oItem, RibbonButton)
            If l_oBouton IsNot Nothing Then Return l_oBouton.Checked
            Dim l_oCase As RibbonCheckBox = TryCast(p_oItem, RibbonCheckBox)
            Return l_oCase IsNot Nothing AndAlso l_oCase.Checked
        End Function

        ''' <summary>
        ''' Shows p_oMenu beside p_rct (coordinates of p_oControle): on its right when p_blnDroite,
        ''' else under it.
        ''' </summary>
        Friend Shared Sub f_AfficherMenu(ByVal p_oMenu As ToolStripDropDown, ByVal p_oControle As Control, ByVal p_rct As Rectangle, ByVal p_blnDroite As Boolean)
            If p_blnDroite Then
                p_oMenu.Show(p_oControle, New Point(p_rct.Right, p_rct.Top))
            Else
                p_oMenu.Show(p_oControle, New Point(p_rct.Left, p_rct.Bottom))
            End If
        End Sub

#End Region

    End Class

End Namespace
