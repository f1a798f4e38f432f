Imports CalreVo.Kernel

''' <summary>
''' Palette de DirectPlanning : les couleurs de la palette standard et celles de l'interface du
''' programme (fond des barres, fond des alertes, teintes des tâches), proposées aux sélecteurs de
''' couleurs des fiches et des listes.
''' </summary>
Public Class claPaletteDP
    Inherits claPalette

#Region "Déclarations"
    ' Couleurs propres au programme (rouge, vert, bleu)
    Private Shared ReadOnly cst_COULEURS_DP(,) As Integer = { _
        {214, 228, 244}, {209, 222, 238}, {120, 147, 190}, {65, 140, 240}, _
        {255, 230, 230}, {255, 117, 117}, {255, 255, 186}, {255, 227, 130}, _
        {252, 180, 65}, {243, 210, 136}, {241, 185, 168}, {170, 170, 255}}
#End Region

#Region "Constructeur"
    Public Sub New()
        MyBase.New()
        For l_intIdx As Integer = 0 To cst_COULEURS_DP.GetUpperBound(0)
            Ajouter(Color.FromArgb(cst_COULEURS_DP(l_intIdx, 0), cst_COULEURS_DP(l_intIdx, 1), cst_COULEURS_DP(l_intIdx, 2)))
        Next
    End Sub
#End Region

End Class
