Imports System.Drawing.Drawing2D

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Outils de dessin : rectangles aux coins arrondis.
    ''' </summary>
    Public NotInheritable Class claDessin

        ''' <summary>
        ''' Coins à arrondir.
        ''' </summary>
        Public Enum Corners
            Toutes = 15
        End Enum

        ''' <summary>
        ''' Contour du rectangle p_Rect aux coins arrondis de rayon p_intRayon (p_Corners = Toutes).
        ''' </summary>
        Public Shared Function RoundRectangle(ByVal p_Rect As Rectangle, ByVal p_intRayon As Integer, ByVal p_Corners As Corners) As GraphicsPath
            Dim l_oChemin As New GraphicsPath
            Dim l_intDiametre As Integer = Math.Max(0, Math.Min(2 * p_intRayon, Math.Min(p_Rect.Width, p_Rect.Height)))

            If l_intDiametre = 0 OrElse p_Corners <> Corners.Toutes Then
                l_oChemin.AddRectangle(p_Rect)
                Return l_oChemin
            End If
            ' Coin haut gauche, puis dans le sens des aiguilles d'une montre
            l_oChemin.AddArc(p_Rect.Left, p_Rect.Top, l_intDiametre, l_intDiametre, 180, 90)
            l_oChemin.AddArc(p_Rect.Right - l_intDiametre, p_Rect.Top, l_intDiametre, l_intDiametre, 270, 90)
            l_oChemin.AddArc(p_Rect.Right - l_intDiametre, p_Rect.Bottom - l_intDiametre, l_intDiametre, l_intDiametre, 0, 90)
            l_oChemin.AddArc(p_Rect.Left, p_Rect.Bottom - l_intDiametre, l_intDiametre, l_intDiametre, 90, 90)
            l_oChemin.CloseFigure()
            Return l_oChemin
        End Function

    End Class

End Namespace
