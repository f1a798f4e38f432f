Namespace CalreVo.Kernel

    ''' <summary>
    ''' Couleurs des boutons dessinés à la main (tons dorés) : fond, bords et reflets des états
    ''' sélectionné et enfoncé, et de la poignée des listes déroulantes.
    ''' </summary>
    Public Class claColorTable

#Region " Bouton sélectionné (survolé) "

        ''' <summary>
        ''' Color.FromArgb with three components gives a fully opaque colour (alpha 255). Every
        ''' getter in this class is built this way, so these colours cover whatever lies beneath
        ''' them instead of blending with it.
        ''' </summary>
        Public ReadOnly Property ButtonSelectedBgOut() As Color
            Get
                Return Color.FromArgb(255, 214, 78)
            End Get
        End Property

        ''' <summary>
        ''' Nothing is cached: each read builds a new Color value. Since Color is a value type, what
        ''' one caller receives cannot alter what later callers get.
        ''' </summary>
        Public ReadOnly Property ButtonSelectedBorderOut() As Color
            Get
                Return Color.FromArgb(194, 169, 120)
            End Get
        End Property

        Public ReadOnly Property ButtonSelectedBorderIn() As Color
            Get
                Return Color.FromArgb(255, 255, 189)
            End Get
        End Property

        ''' <summary>
        ''' ButtonSelectedGlossyNorth and ButtonSelectedGlossySouth form a pair, (255, 253, 219) and
        ''' (255, 231, 144). The North colour is at least as high as the South one in every
        ''' component, so it is the lighter of the two.
        ''' </summary>
        Public ReadOnly Property ButtonSelectedGlossyNorth() As Color
            Get
                Return Color.FromArgb(255, 253, 219)
            End Get
        End Property

        Public ReadOnly Property ButtonSelectedGlossySouth() As Color
            Get
                Return Color.FromArgb(255, 231, 144)
            End Get
        End Property

#End Region

#Region " Bouton enfoncé "

        ''' <summary>
        ''' The pressed-state group has the same members as the selected-state group, plus
        ''' ButtonPressedBgCenter, which has no selected-state counterpart, so drawing code that
        ''' switches between the two states has one extra colour to deal with here.
        ''' </summary>
        Public ReadOnly Property ButtonPressedBgOut() As Color
            Get
                Return Color.FromArgb(248, 181, 106)
            End Get
        End Property

        Public ReadOnly Property ButtonPressedBgCenter() As Color
            Get
                Return Color.FromArgb(253, 241, 176)
            End Get
        End Property

        Public ReadOnly Property ButtonPressedBorderOut() As Color
            Get
                Return Color.FromArgb(139, 118, 84)
            End Get
        End Property

        Public ReadOnly Property ButtonPressedBorderIn() As Color
            Get
                Return Color.FromArgb(209, 159, 115)
            End Get
        End Property

        ''' <summary>
        ''' As with the selected pair, the North colour (253, 211, 168) is lighter than the South
        ''' one (252, 181, 102) in every component.
        ''' </summary>
        Public ReadOnly Property ButtonPressedGlossyNorth() As Color
            Get
                Return Color.FromArgb(253, 211, 168)
            End Get
        End Property

        Public ReadOnly Property ButtonPressedGlossySouth() As Color
            Get
                Return Color.FromArgb(252, 181, 102)
            End Get
        End Property

#End Region

#Region " Poignée des listes déroulantes "

        ''' <summary>
        ''' The grip colours do not depend on any button state; DropDownGripNorth is plain white
        ''' (255, 255, 255).
        ''' </summary>
        Public ReadOnly Property DropDownGripNorth() As Color
            Get
                Return Color.FromArgb(255, 255, 255)
            End Get
        End Property

        Public ReadOnly Property DropDownGripLight() As Color
            Get
                Return Color.FromArgb(233, 238, 238)
            End Get
        End Property

        Public ReadOnly Property DropDownGripDark() As Color
            Get
                Return Color.FromArgb(197, 197, 197)
            End Get
        End Property

        Public ReadOnly Property DropDownGripBorder() As Color
            Get
                Return Color.FromArgb(221, 231, 238)
            End Get
        End Property

#End Region

    End Class

End Namespace
