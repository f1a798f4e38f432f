' Ressources du visualisateur (My.Resources.ID_RES), lues dans Resources.resx.

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

#Region " Déclarations "

        Private _oResourceManager As Global.System.Resources.ResourceManager

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Gestionnaire des ressources "DPL2_File_Viewer.Resources", créé au premier appel.
        ''' </summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _oResourceManager Is Nothing Then
                    _oResourceManager = New Global.System.Resources.ResourceManager("DPL2_File_Viewer.Resources", GetType(Resources).Assembly)
                End If
                Return _oResourceManager
            End Get
        End Property

        ''' <summary>
        ''' Numéro de la source des textes localisés du visualisateur.
        ''' </summary>
        Friend ReadOnly Property ID_RES() As String
            Get
                Return ResourceManager.GetString("ID_RES")
            End Get
        End Property

#End Region

    End Module

End Namespace
