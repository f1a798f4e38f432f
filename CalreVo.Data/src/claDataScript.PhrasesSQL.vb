Imports System.Xml

Partial Public MustInherit Class claDataScript

#Region "Structures"

    ''' <summary>
    ''' State of the script object: application folder, the header read from a model (description,
    ''' versions, revision, multi-pass flag) and the scripts found by Recherche_ListeScripts.
    ''' </summary>
    Friend NotInheritable Class stInstance
        Friend strRepertoire As String
        Friend strFichierImport As String
        Friend strDescription As String
        Friend strVersionProgramme As String
        Friend strVersionSQL As String
        Friend intRevisionSQL As Integer
        Friend blnIsMultiPasse As Boolean
        ''' <summary>Set when a script keeps its revision but changes the version.</summary>
        Friend blnIsMAJVersion As Boolean
        Friend listScript As New List(Of stInformationScript)
    End Class

    ''' <summary>SQL Server instance as claInstanceSQLSERVER keeps it: name, cluster flag, version.</summary>
    Friend NotInheritable Class InfoEnvironnement
        Friend NomEnvironnement As String
        Friend EstModeClusterise As Boolean
        Friend Version As String
    End Class

#End Region

#Region "Phrases SQL"
    ' SQL phrases and names of the version and revision records and the prefix of the update
    ' methods (Execute_Mise_A_Jour). The sources do not hold them: reaching one throws.

    Private ReadOnly Property GetphrDebutProcedure() As String
        Get
            Return f_TexteMasque("GetphrDebutProcedure")
        End Get
    End Property

    Private ReadOnly Property GetphrSeparateurProcedure() As String
        Get
            Return f_TexteMasque("GetphrSeparateurProcedure")
        End Get
    End Property

    Private ReadOnly Property GetphrSeparateurVersion() As String
        Get
            Return f_TexteMasque("GetphrSeparateurVersion")
        End Get
    End Property

    Private ReadOnly Property GetphrSeparateurValeur() As String
        Get
            Return f_TexteMasque("GetphrSeparateurValeur")
        End Get
    End Property

    Private ReadOnly Property GetphrNomTable() As String
        Get
            Return f_TexteMasque("GetphrNomTable")
        End Get
    End Property

    Private ReadOnly Property GetphrColonne_Valeur() As String
        Get
            Return f_TexteMasque("GetphrColonne_Valeur")
        End Get
    End Property

    Private ReadOnly Property GetphrVariable_Version_Base() As String
        Get
            Return f_TexteMasque("GetphrVariable_Version_Base")
        End Get
    End Property

    Private ReadOnly Property GetphrVariable_Revision_Base() As String
        Get
            Return f_TexteMasque("GetphrVariable_Revision_Base")
        End Get
    End Property

    Private ReadOnly Property GetphrVariableNumRevisionResultat() As String
        Get
            Return f_TexteMasque("GetphrVariableNumRevisionResultat")
        End Get
    End Property

    Private ReadOnly Property GetphrLecture_Version_Base() As String
        Get
            Return f_TexteMasque("GetphrLecture_Version_Base")
        End Get
    End Property

    Private ReadOnly Property GetphrLecture_Revision_Base() As String
        Get
            Return f_TexteMasque("GetphrLecture_Revision_Base")
        End Get
    End Property

    Private ReadOnly Property GetphrMAJ_Version_Base() As String
        Get
            Return f_TexteMasque("GetphrMAJ_Version_Base")
        End Get
    End Property

    Private ReadOnly Property GetphrMAJ_Revision_Base() As String
        Get
            Return f_TexteMasque("GetphrMAJ_Revision_Base")
        End Get
    End Property

    Private ReadOnly Property GetphrMAJ_Revision_Base2() As String
        Get
            Return f_TexteMasque("GetphrMAJ_Revision_Base2")
        End Get
    End Property

    ''' <summary>
    ''' Script of the Oracle function that checks and inserts one impact (twin of
    ''' Build_Function_CheckConsistence). Its text is not in the sources: reaching it throws.
    ''' </summary>
    Private Function Build_Function_CheckAndInsert(ByVal Esquema As String, ByVal Tabla As String, ByVal ConsultaTabla As String, ByVal Ejemplo As String, ByVal NombreMostrado As String, ByVal Signo As String, ByVal Sentencia As String) As String
        Return String.Format(f_TexteMasque("Build_Function_CheckAndInsert"), Esquema, Tabla, ConsultaTabla, Ejemplo, NombreMostrado, Signo, Sentencia)
    End Function

    Private Shared Function f_TexteMasque(ByVal p_strNom As String) As String
        Throw New claTexteMasqueException("claDataScript." & p_strNom)
    End Function
#End Region

End Class
