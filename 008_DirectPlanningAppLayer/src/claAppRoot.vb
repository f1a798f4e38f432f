Namespace DirectPlanning.AppLayer

    ''' <summary>
    ''' Base des objets de la couche application attachés à un planning : Dispose les en détache
    ''' (chaque classe libère ce qu'elle tient) ; un objet libéré ne sert plus.
    ''' </summary>
    Public MustInherit Class claAppRoot
        Implements IDisposable

        Private _blnLibere As Boolean

        Public ReadOnly Property Est_Libere() As Boolean
            Get
                Return _blnLibere
            End Get
        End Property

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            _blnLibere = True
        End Sub

    End Class

End Namespace
