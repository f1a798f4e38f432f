Namespace My

    Partial Friend NotInheritable Class MySettings

#Region "Générateur de scripts"
        ' Tag names and SQL templates of the script generator (claDataScript.Donnees). They come from the
        ' application's configuration file; the sources hold none of their values, so a setting the
        ' configuration lacks throws rather than match nothing.

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagClase() As String
            Get
                ' Each getter passes its own property name as the key, and the key must match that
                ' name letter for letter. The settings indexer looks a value up by the name of the
                ' attributed property, so renaming tagClase without changing "tagClase" (or the
                ' reverse) breaks the lookup before f_Valeur's Nothing check is reached.
                Return f_Valeur("tagClase")
            End Get
        End Property

        ''' <summary>
        ''' ApplicationScopedSetting makes the value read-only at run time and takes it from the
        ''' application-level section, so there is no per-user override and no setter to call.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagConexion() As String
            Get
                Return f_Valeur("tagConexion")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagTable() As String
            Get
                Return f_Valeur("tagTable")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagListValues() As String
            Get
                Return f_Valeur("tagListValues")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagColumna() As String
            Get
                Return f_Valeur("tagColumna")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagWhere() As String
            Get
                Return f_Valeur("tagWhere")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagKeyFields() As String
            Get
                Return f_Valeur("tagKeyFields")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagCountFields() As String
            Get
                Return f_Valeur("tagCountFields")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagListUpdate() As String
            Get
                Return f_Valeur("tagListUpdate")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagSetFields() As String
            Get
                Return f_Valeur("tagSetFields")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagSetValues() As String
            Get
                Return f_Valeur("tagSetValues")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property tagCondicion() As String
            Get
                Return f_Valeur("tagCondicion")
            End Get
        End Property

        ''' <summary>
        ''' INSERCION and the four templates after it go through the same f_Valeur check as the tag
        ''' names. A template with no value therefore raises claTexteMasqueException naming it, for
        ''' example "My.Settings.INSERCION".
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property INSERCION() As String
            Get
                Return f_Valeur("INSERCION")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property LISTAACTUALIZACION() As String
            Get
                Return f_Valeur("LISTAACTUALIZACION")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property ACTUALIZACION() As String
            Get
                Return f_Valeur("ACTUALIZACION")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property ACTUALIZACIONSINCONDICION() As String
            Get
                Return f_Valeur("ACTUALIZACIONSINCONDICION")
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute()> _
        Public ReadOnly Property TERMINACIONACTUALIZACION() As String
            Get
                Return f_Valeur("TERMINACIONACTUALIZACION")
            End Get
        End Property

        ''' <summary>
        ''' Every property in this region relies on this helper. It turns a Nothing setting into an
        ''' exception carrying "My.Settings." plus the key, so tagWhere with no value raises with
        ''' "My.Settings.tagWhere".
        ''' </summary>
        Private Function f_Valeur(ByVal p_strNom As String) As String
            ' Me(...) is the ApplicationSettingsBase indexer, which returns Object. CType converts
            ' that to String, and a value that is Nothing stays Nothing for the check below.
            Dim strValeur As String = CType(Me(p_strNom), String)
            ' Only Nothing is rejected. A value that is present but empty passes and is returned
            ' as is, so callers must cope with empty tags or templates themselves.
            If strValeur Is Nothing Then Throw New claTexteMasqueException("My.Settings." & p_strNom)
            Return strValeur
        End Function
#End Region

    End Class

End Namespace
