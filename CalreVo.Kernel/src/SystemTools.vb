Namespace CalreVo.Kernel

    ''' <summary>
    ''' Renseignements sur le système : facteur d'échelle de l'affichage, version de Windows.
    ''' </summary>
    Public NotInheritable Class SystemTools

        ' Résolution de référence (zoom d'affichage 100 %)
        Private Const cst_DPI_REFERENCE As Single = 96.0F

        ''' <summary>
        ''' Facteurs d'échelle horizontal et vertical de l'écran (1 à 100 %, 1,25 à 125 %...).
        ''' </summary>
        Public Shared Sub SetScaleFactor(ByRef p_sngFacteurX As Single, ByRef p_sngFacteurY As Single)
            Using l_oControle As New Control
                SetScaleFactor(l_oControle, p_sngFacteurX, p_sngFacteurY)
            End Using
        End Sub

        ''' <summary>
        ''' Facteurs d'échelle de l'affichage de p_oControle (écran si Nothing).
        ''' </summary>
        Public Shared Sub SetScaleFactor(ByVal p_oControle As Control, ByRef p_sngFacteurX As Single, ByRef p_sngFacteurY As Single)
            If p_oControle Is Nothing Then
                SetScaleFactor(p_sngFacteurX, p_sngFacteurY)
                Exit Sub
            End If
            Using l_oGraphics As Graphics = p_oControle.CreateGraphics()
                p_sngFacteurX = l_oGraphics.DpiX / cst_DPI_REFERENCE
                p_sngFacteurY = l_oGraphics.DpiY / cst_DPI_REFERENCE
            End Using
        End Sub

        ''' <summary>
        ''' Vrai sous Windows Vista (NT 6.0) ou plus récent.
        ''' </summary>
        Public Shared ReadOnly Property WindowsVersion_IsVistaOrLater() As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major >= 6
            End Get
        End Property

    End Class

End Namespace
