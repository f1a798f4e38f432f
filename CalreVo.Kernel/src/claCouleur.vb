Imports System.Drawing.Drawing2D

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Motif de remplissage d'une couleur : Aucun (-1) pour un aplat, sinon la valeur d'un
    ''' System.Drawing.Drawing2D.HatchStyle (hachures noires sur la couleur).
    ''' </summary>
    Public Enum eMotifCouleur
        Aucun = -1
    End Enum

    ''' <summary>
    ''' Une couleur, connue par sa valeur ARGB, et ses pinceaux.
    ''' </summary>
    Public Class claCouleur

#Region " Déclarations "

        Private _intARGB As Integer

#End Region

#Region " Constructeur "

        Public Sub New(ByVal p_intARGB As Integer)
            _intARGB = p_intARGB
        End Sub

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Valeur ARGB (Color.ToArgb).
        ''' </summary>
        Public ReadOnly Property ARGB() As Integer
            Get
                Return _intARGB
            End Get
        End Property

        Public ReadOnly Property Color() As Color
            Get
                Return Drawing.Color.FromArgb(_intARGB)
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Pinceau de la couleur pour le motif p_intMotif (un eMotifCouleur) : aplat pour
        ''' eMotifCouleur.Aucun (ou une valeur hors des HatchStyle), hachures noires sinon.
        ''' </summary>
        Public Function GetBrush(ByVal p_intMotif As Integer) As Brush
            If p_intMotif < HatchStyle.Horizontal OrElse p_intMotif > HatchStyle.SolidDiamond Then Return New SolidBrush(Me.Color)
            Return New HatchBrush(CType(p_intMotif, HatchStyle), Drawing.Color.Black, Me.Color)
        End Function

#End Region

    End Class

End Namespace
