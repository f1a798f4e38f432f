Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Base des objets de la couche application attachés à un planning : Dispose les en détache
    ''' (chaque classe libère ce qu'elle tient) ; un objet libéré ne sert plus.
    ''' </summary>
    Public MustInherit Class claAppRoot
        Implements IDisposable

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            ' Rien à libérer ici : chaque classe dérivée libère ce qu'elle tient
        End Sub

    End Class

End Namespace
