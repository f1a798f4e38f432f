' Ressources du programme (My.Resources.ID_RES, My.Resources.Revision), lues dans Resources.resx.

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

#Region " Déclarations "

        Private _oResourceManager As Global.System.Resources.ResourceManager

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Gestionnaire des ressources "DirectPlanning.WinLayer.Resources", créé au premier appel.
        ''' </summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _oResourceManager Is Nothing Then
                    _oResourceManager = New Global.System.Resources.ResourceManager("DirectPlanning.WinLayer.Resources", GetType(Resources).Assembly)
                End If
                Return _oResourceManager
            End Get
        End Property

        ''' <summary>
        ''' Numéro sous lequel Main.Main inscrit les textes "DirectPlanning 2" dans la localisation.
        ''' </summary>
        Friend ReadOnly Property ID_RES() As String
            Get
                Return ResourceManager.GetString("ID_RES")
            End Get
        End Property

        ''' <summary>
        ''' Troisième nombre de la version du programme.
        ''' </summary>
        Friend ReadOnly Property Revision() As String
            Get
                Return ResourceManager.GetString("Revision")
            End Get
        End Property

#End Region

    End Module

End Namespace
