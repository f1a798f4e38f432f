Imports System.Drawing.Drawing2D

Partial Class ctlMarqueursTache

#Region "Constructeur"

    ''' <summary>
    ''' Les 5 marqueurs (indices 1 à 5, l'indice 0 ne sert pas), inactifs et sans couleur ; les
    ''' traits et la bulle des marqueurs, comme ceux de ctlDetailTacheMarqueur. La disposition
    ''' (sens, marges, taille, libellé) vient ensuite des propriétés que pose le parent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ReDim _MarqueurActif(5)
        ReDim _MarqueurInactifVisible(5)
        ReDim _MarqueurBrush(5)
        ReDim _tabEtat(5)

        _InactiveBrush = New SolidBrush(Color.LightGray)
        _InvisiblePen = New Pen(Color.Black)
        _InvisiblePen.DashStyle = DashStyle.Dash
        _InvisiblePen.DashOffset = 2
        _VisiblePen = New Pen(Color.Gray)
        _VisiblePen.DashStyle = DashStyle.Solid
        _ToolTip = New ToolTip

        _blnGestionHorizontale = True
        _blnAfficheLabel = True
        _shtLargeurLabel = -1
        _sizMarqueur = pic_Marqueur_1.Size
    End Sub

#End Region

End Class
