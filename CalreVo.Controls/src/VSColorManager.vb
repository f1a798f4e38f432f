''' <summary>
''' Couleurs et dessins partagés par les boutons image des contrôles CalreVo : surbrillance d'un
''' bouton survolé ou enfoncé, image d'un bouton désactivé. Les pinceaux sont créés une fois et
''' libérés par Dispose.
''' </summary>
Public Class VSColorManager
    Implements IDisposable

#Region "Enumérations"

    ''' <summary>
    ''' État du bouton à dessiner.
    ''' </summary>
    Public Enum HighlightMode
        ''' <summary>Bouton survolé par la souris.</summary>
        Hot = 0
        ''' <summary>Bouton enfoncé.</summary>
        Pushed = 1
    End Enum

#End Region

#Region "Déclarations"

    Private _oBrushHot As SolidBrush
    Private _oBrushPushed As SolidBrush
    Private _oPenBordure As Pen
    Private _blnDisposed As Boolean = False

#End Region

#Region "Constructeurs / Destructeurs"

    Public Sub New()
        _oBrushHot = New SolidBrush(Color.FromArgb(255, 231, 162))
        _oBrushPushed = New SolidBrush(Color.FromArgb(255, 171, 63))
        _oPenBordure = New Pen(SystemColors.Highlight)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _blnDisposed Then Exit Sub
        _oBrushHot.Dispose()
        _oBrushPushed.Dispose()
        _oPenBordure.Dispose()
        _blnDisposed = True
    End Sub

#End Region

#Region "Méthodes Publiques"

    ''' <summary>
    ''' Remplit le fond du bouton de la couleur de l'état demandé, avec un cadre si p_blnBordure.
    ''' </summary>
    Public Sub DrawButtonHighlight(ByVal g As Graphics, ByVal p_Bounds As Rectangle, ByVal p_blnBordure As Boolean, ByVal p_Mode As HighlightMode)
        If _blnDisposed OrElse p_Bounds.Width <= 0 OrElse p_Bounds.Height <= 0 Then Exit Sub
        If p_Mode = HighlightMode.Pushed Then
            g.FillRectangle(_oBrushPushed, p_Bounds)
        Else
            g.FillRectangle(_oBrushHot, p_Bounds)
        End If
        If p_blnBordure Then
            g.DrawRectangle(_oPenBordure, p_Bounds.X, p_Bounds.Y, p_Bounds.Width - 1, p_Bounds.Height - 1)
        End If
    End Sub

    ''' <summary>
    ''' Dessine l'image en grisé, mise à la taille de p_Bounds, sur la couleur de fond donnée.
    ''' </summary>
    Public Sub DrawImageDisabled(ByVal g As Graphics, ByVal p_Image As Image, ByVal p_Bounds As Rectangle, ByVal p_BackColor As Color)
        If p_Image Is Nothing OrElse p_Bounds.Width <= 0 OrElse p_Bounds.Height <= 0 Then Exit Sub
        Using w_Bitmap As New Bitmap(p_Bounds.Width, p_Bounds.Height)
            Using w_g As Graphics = Graphics.FromImage(w_Bitmap)
                w_g.DrawImage(p_Image, 0, 0, p_Bounds.Width, p_Bounds.Height)
            End Using
            ControlPaint.DrawImageDisabled(g, w_Bitmap, p_Bounds.X, p_Bounds.Y, p_BackColor)
        End Using
    End Sub

#End Region

End Class
