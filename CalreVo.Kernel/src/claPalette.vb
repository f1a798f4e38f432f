Namespace CalreVo.Kernel

    ''' <summary>
    ''' Palette des couleurs proposées par le sélecteur de couleurs : 40 couleurs (5 lignes de 8),
    ''' une couleur par défaut et une couleur d'alerte. Une palette d'application en hérite.
    ''' </summary>
    Public Class claPalette

#Region " Déclarations "

        ' Couleurs de base, ligne par ligne (rouge, vert, bleu)
        Private Shared ReadOnly cst_COULEURS(,) As Integer = { _
            {0, 0, 0}, {153, 51, 0}, {51, 51, 0}, {0, 51, 0}, {0, 51, 102}, {0, 0, 128}, {51, 51, 153}, {51, 51, 51}, _
            {128, 0, 0}, {255, 102, 0}, {128, 128, 0}, {0, 128, 0}, {0, 128, 128}, {0, 0, 255}, {102, 102, 153}, {128, 128, 128}, _
            {255, 0, 0}, {255, 153, 0}, {153, 204, 0}, {51, 153, 102}, {51, 204, 204}, {51, 102, 255}, {128, 0, 128}, {150, 150, 150}, _
            {255, 0, 255}, {255, 204, 0}, {255, 255, 0}, {0, 255, 0}, {0, 255, 255}, {0, 204, 255}, {153, 51, 102}, {192, 192, 192}, _
            {255, 153, 204}, {255, 204, 153}, {255, 255, 153}, {204, 255, 204}, {204, 255, 255}, {153, 204, 255}, {204, 153, 255}, {255, 255, 255}}

        ''' <summary>
        ''' Nombre de couleurs par ligne du sélecteur.
        ''' </summary>
        Friend Const cst_COULEURS_PAR_LIGNE As Integer = 8

        Private _colCouleurs As New Dictionary(Of Integer, claCouleur)
        Private _oCouleurDefaut As claCouleur
        Private _oCouleurAlerte As claCouleur
        Private _colDonnees As New List(Of claCouleur)

#End Region

#Region " Constructeur "

        Public Sub New()
            For l_intIdx As Integer = 0 To cst_COULEURS.GetUpperBound(0)
                Ajouter(Drawing.Color.FromArgb(cst_COULEURS(l_intIdx, 0), cst_COULEURS(l_intIdx, 1), cst_COULEURS(l_intIdx, 2)))
            Next
            _oCouleurDefaut = New claCouleur(Drawing.Color.FromArgb(153, 204, 255).ToArgb)
            _oCouleurAlerte = New claCouleur(Drawing.Color.Red.ToArgb)
        End Sub

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Couleurs de la palette, par valeur ARGB, dans l'ordre du sélecteur.
        ''' </summary>
        Public ReadOnly Property Couleurs() As Dictionary(Of Integer, claCouleur)
            Get
                Return _colCouleurs
            End Get
        End Property

        Public ReadOnly Property CouleurDefaut() As claCouleur
            Get
                Return _oCouleurDefaut
            End Get
        End Property

        Public ReadOnly Property CouleurAlerte() As claCouleur
            Get
                Return _oCouleurAlerte
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Ajoute une couleur à la palette (une couleur déjà présente n'est pas doublée).
        ''' </summary>
        Protected Sub Ajouter(ByVal p_Couleur As Color)
            If Not _colCouleurs.ContainsKey(p_Couleur.ToArgb) Then _colCouleurs.Add(p_Couleur.ToArgb, New claCouleur(p_Couleur.ToArgb))
        End Sub

        ''' <summary>
        ''' Couleur de la palette la plus éloignée de toutes celles déjà données (la première est
        ''' la plus éloignée de la couleur par défaut) : des appels successifs donnent des couleurs
        ''' bien distinctes. Quand toutes ont été données, la série recommence.
        ''' </summary>
        Public Function GetCouleurEloignee() As claCouleur
            Dim l_oChoix As claCouleur = Nothing
            Dim l_dblMeilleure As Double = -1

            If _colDonnees.Count >= _colCouleurs.Count Then _colDonnees.Clear()
            For Each l_oCouleur As claCouleur In _colCouleurs.Values
                Dim l_dblDistance As Double = f_Distance(l_oCouleur, _oCouleurDefaut)

                If _colDonnees.Exists(Function(c) c.ARGB = l_oCouleur.ARGB) Then Continue For
                For Each l_oDonnee As claCouleur In _colDonnees
                    l_dblDistance = Math.Min(l_dblDistance, f_Distance(l_oCouleur, l_oDonnee))
                Next
                If l_dblDistance > l_dblMeilleure Then
                    l_dblMeilleure = l_dblDistance
                    l_oChoix = l_oCouleur
                End If
            Next
            _colDonnees.Add(l_oChoix)
            Return l_oChoix
        End Function

        ''' <summary>
        ''' Passe la palette en teintes claires : chaque couleur est mêlée de moitié de blanc, pour
        ''' servir de fond (noir devient gris moyen, rouge devient rose).
        ''' </summary>
        Public Sub Transforme()
            Dim l_colClaires As New Dictionary(Of Integer, claCouleur)

            For Each l_oCouleur As claCouleur In _colCouleurs.Values
                Dim l_Couleur As Color = l_oCouleur.Color
                Dim l_intARGB As Integer = Drawing.Color.FromArgb((l_Couleur.R + 255) \ 2, (l_Couleur.G + 255) \ 2, (l_Couleur.B + 255) \ 2).ToArgb

                If Not l_colClaires.ContainsKey(l_intARGB) Then l_colClaires.Add(l_intARGB, New claCouleur(l_intARGB))
            Next
            _colCouleurs = l_colClaires
            _colDonnees.Clear()
        End Sub

        ' Distance entre deux couleurs dans l'espace RGB
        Private Shared Function f_Distance(ByVal p_oCouleur1 As claCouleur, ByVal p_oCouleur2 As claCouleur) As Double
            Dim l_Couleur1 As Color = p_oCouleur1.Color
            Dim l_Couleur2 As Color = p_oCouleur2.Color

            Return Math.Sqrt((CInt(l_Couleur1.R) - l_Couleur2.R) ^ 2 + (CInt(l_Couleur1.G) - l_Couleur2.G) ^ 2 + (CInt(l_Couleur1.B) - l_Couleur2.B) ^ 2)
        End Function

#End Region

    End Class

End Namespace
