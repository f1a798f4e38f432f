Imports System.Drawing.Drawing2D

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Outils de dessin : rectangles aux coins arrondis.
    ''' </summary>
    Public NotInheritable Class claDessin

        ''' <summary>
        ''' Coins à arrondir (combinables).
        ''' </summary>
        <Flags()> _
        Public Enum Corners
            Aucun = 0
            HautGauche = 1
            HautDroite = 2
            BasGauche = 4
            BasDroite = 8
            Toutes = HautGauche Or HautDroite Or BasGauche Or BasDroite
        End Enum

        ''' <summary>
        ''' Contour du rectangle p_Rect dont les coins p_Corners sont arrondis de rayon p_intRayon.
        ''' </summary>
        Public Shared Function RoundRectangle(ByVal p_Rect As Rectangle, ByVal p_intRayon As Integer, ByVal p_Corners As Corners) As GraphicsPath
            Dim l_oChemin As New GraphicsPath
            Dim l_intDiametre As Integer = Math.Max(0, Math.Min(2 * p_intRayon, Math.Min(p_Rect.Width, p_Rect.Height)))

            ' Coin haut gauche, puis dans le sens des aiguilles d'une montre
            If l_intDiametre > 0 AndAlso (p_Corners And Corners.HautGauche) <> 0 Then
                l_oChemin.AddArc(p_Rect.Left, p_Rect.Top, l_intDiametre, l_intDiametre, 180, 90)
            Else
                l_oChemin.AddLine(p_Rect.Left, p_Rect.Top, p_Rect.Left, p_Rect.Top)
            End If
            If l_intDiametre > 0 AndAlso (p_Corners And Corners.HautDroite) <> 0 Then
                l_oChemin.AddArc(p_Rect.Right - l_intDiametre, p_Rect.Top, l_intDiametre, l_intDiametre, 270, 90)
            Else
                l_oChemin.AddLine(p_Rect.Right, p_Rect.Top, p_Rect.Right, p_Rect.Top)
            End If
            If l_intDiametre > 0 AndAlso (p_Corners And Corners.BasDroite) <> 0 Then
                l_oChemin.AddArc(p_Rect.Right - l_intDiametre, p_Rect.Bottom - l_intDiametre, l_intDiametre, l_intDiametre, 0, 90)
            Else
                l_oChemin.AddLine(p_Rect.Right, p_Rect.Bottom, p_Rect.Right, p_Rect.Bottom)
            End If
            If l_intDiametre > 0 AndAlso (p_Corners And Corners.BasGauche) <> 0 Then
                l_oChemin.AddArc(p_Rect.Left, p_Rect.Bottom - l_intDiametre, l_intDiametre, l_intDiametre, 90, 90)
            Else
                l_oChemin.AddLine(p_Rect.Left, p_Rect.Bottom, p_Rect.Left, p_Rect.Bottom)
            End If
            l_oChemin.CloseFigure()
            Return l_oChemin
        End Function

    End Class

End Namespace
