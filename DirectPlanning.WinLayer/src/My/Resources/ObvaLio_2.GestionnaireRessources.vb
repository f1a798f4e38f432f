Namespace My.Resources

    ' Les textes _#0312 à _#0631 que lit ObvaLio_2 sont ceux de "DirectPlanning 2" (entre
    ' DirectPlanning_2 et DirectPlanning_2.Textes0632a0951) : même fichier de ressources.
    Partial Class ObvaLio_2

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                Return DirectPlanning_2.ResourceManager
            End Get
        End Property

    End Class

End Namespace
