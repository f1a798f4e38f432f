''' <summary>
''' Builds script text by joining fixed resource fragments with caller-supplied database names,
''' folder paths, file names and schedule values, and leaves the result in the shared al_ScriptTool
''' list for other code to read. Each LoadScript_ method replaces that list with a new ArrayList, so
''' only the statements of the latest call remain and must be read before the next load. Folder
''' arguments pass through PreparChaineConnection first. Job-related methods derive the job name
''' through Get_JobName, so creating and looking up a job with the same base and day give the same
''' name.
''' </summary>
Public Class SQLServerTool

#Region " Commun "
    ''' <summary>
    ''' Appends the T0057 fragment only when the T0056 fragment is not already present, so preparing
    ''' an already prepared path leaves it unchanged; a Nothing argument makes Contains throw.
    ''' </summary>
    Private Shared Function PreparChaineConnection(ByVal NomBase As String) As String
        Return If(NomBase.Contains(My.Resources.T0056), NomBase, NomBase & My.Resources.T0057)
    End Function


#End Region

#Region " Gestion des objets "
    ''' <summary>
    ''' Produces a single entry. The prepared folder and the file name are concatenated with nothing
    ''' between them, so any separator has to come from PreparChaineConnection.
    ''' </summary>
    Public Shared Sub LoadScript_BackupBase(ByVal p_NomBase As String, ByVal p_RepertoireBackup As String, ByVal p_FichierBackup As String)
        p_RepertoireBackup = PreparChaineConnection(p_RepertoireBackup)

        al_ScriptTool = New ArrayList
        Dim ScriptTool As String = String.Concat(New String() {My.Resources.T0058, p_NomBase, My.Resources.T0059,
                                    p_RepertoireBackup, p_FichierBackup, My.Resources.T0060 _
                                    })
        al_ScriptTool.Add(ScriptTool)
    End Sub
    ''' <summary>
    ''' Produces one entry built only from the prepared folder and file name; no database name is
    ''' involved.
    ''' </summary>
    Public Shared Sub LoadScript_VerifBackupBase(ByVal p_RepertoireBackup As String, ByVal p_FichierBackup As String)

        p_RepertoireBackup = PreparChaineConnection(p_RepertoireBackup)

        al_ScriptTool = New ArrayList
        Dim ScriptTool As String = My.Resources.T0064 & p_RepertoireBackup & p_FichierBackup & My.Resources.T0065
        al_ScriptTool.Add(ScriptTool)
    End Sub
    ''' <summary>
    ''' Produces two entries in a fixed order: first a statement built around the database name,
    ''' then one that combines the name with the prepared folder and file in the same way as
    ''' LoadScript_BackupBase.
    ''' </summary>
    Public Shared Sub LoadScript_RestoreBase(ByVal p_NomBase As String, ByVal p_RepertoireBackup As String, ByVal p_FichierBackup As String)
        al_ScriptTool = New ArrayList
        p_RepertoireBackup = PreparChaineConnection(p_RepertoireBackup)

        Dim ScriptTool As String = My.Resources.T0066 & p_NomBase & My.Resources.T0067
        al_ScriptTool.Add(ScriptTool)
        ScriptTool = String.Concat(New String() {My.Resources.T0068, p_NomBase, My.Resources.T0069, p_RepertoireBackup, p_FichierBackup,
                                    My.Resources.T0070 _
                                   })
        al_ScriptTool.Add(ScriptTool)
    End Sub

    ''' <summary>
    ''' Enum.ToString gives the member name rather than its number, so Monday yields T0071 &amp;
    ''' base &amp; T0072 &amp; "Monday".
    ''' </summary>
    Public Shared Function Get_JobName(ByVal p_NomBase As String, ByVal p_DayOfWeek As System.DayOfWeek) As String
        Return My.Resources.T0071 & p_NomBase & My.Resources.T0072 & p_DayOfWeek.ToString()
    End Function

    ''' <summary>
    ''' Produces three entries; only the last one carries the database name, appended at its end.
    ''' </summary>
    Public Shared Sub LoadScript_ListJob_Base(ByVal p_NomBase As String)
        al_ScriptTool = New ArrayList
        Dim scriptTool As String = My.Resources.T0073
        al_ScriptTool.Add(scriptTool)

        scriptTool = My.Resources.T0074
        al_ScriptTool.Add(scriptTool)

        scriptTool = My.Resources.T0075 & p_NomBase
        al_ScriptTool.Add(scriptTool)
    End Sub
    ''' <summary>
    ''' Produces three entries: a fixed opening, the derived job name wrapped in T0077/T0078, and a
    ''' closing entry ending with the database name.
    ''' </summary>
    Public Shared Sub LoadScript_GetJob_Base(ByVal p_NomBase As String, ByVal p_DayOfWeek As System.DayOfWeek)
        Dim JobName As String = Get_JobName(p_NomBase, p_DayOfWeek)
        al_ScriptTool = New ArrayList
        Dim Str As String = My.Resources.T0076
        al_ScriptTool.Add(Str)
        Str = My.Resources.T0077 & JobName & My.Resources.T0078
        al_ScriptTool.Add(Str)
        Str = My.Resources.T0079 + p_NomBase
        al_ScriptTool.Add(Str)
    End Sub
    ''' <summary>
    ''' Produces five entries in order: a fixed opening, the job definition, the schedule, the job
    ''' step carrying the backup command, and two closing entries built from the job name and the
    ''' database name.
    ''' </summary>
    Public Shared Sub LoadScript_CreateJob_BackupBase(ByVal p_NomBase As String, ByVal p_RepertoireBackup As String, ByVal p_FichierBackup As String, ByVal p_FichierRapport As String, ByVal p_DayOfWeek As System.DayOfWeek, ByVal p_Heure As Byte, ByVal p_Minute As Byte)
        p_RepertoireBackup = PreparChaineConnection(p_RepertoireBackup)
        Dim JobName As String = Get_JobName(p_NomBase, p_DayOfWeek)

        Dim Day As String = p_DayOfWeek.ToString() & My.Resources.T0080 & p_NomBase

        Dim Step_Name As String = My.Resources.T0081 & JobName
        Dim DT_Owner As String = My.Resources.T0082 & JobName

        al_ScriptTool = New ArrayList
        Dim Str As String = My.Resources.T0083
        al_ScriptTool.Add(Str)

        Dim Script() As String = {My.Resources.T0084, JobName, My.Resources.T0085,
                                    Day, My.Resources.T0086 _
                                   }
        Str = String.Concat(Script)
        al_ScriptTool.Add(Str)

        ' DayOfWeek runs from Sunday=0 to Saturday=6, so this is a one-bit mask: Sunday 1, Monday
        ' 2, Wednesday 8, Saturday 64. The Double result of 2^n is always within Int16 range.
        Dim DayOfWeek_ID As Int16 = CShort(2 ^ CInt(p_DayOfWeek))

        ' Hour and minute are formatted separately and then T0091 is appended; there is no range
        ' check, so an hour of 25 passes through unchanged.
        Dim Heure_De_Debut As String = p_Heure.ToString(My.Resources.T0089) & p_Minute.ToString(My.Resources.T0090) & My.Resources.T0091

        Script = {My.Resources.T0095, JobName, My.Resources.T0096, Step_Name, My.Resources.T0097, CStr(DayOfWeek_ID),
                   My.Resources.T0098, Heure_De_Debut _
                                   }
        Str = String.Concat(Script)
        al_ScriptTool.Add(Str)

        ' Commande_Backup is not added to the list by itself; it is embedded in the job step entry
        ' built next.
        Script = {My.Resources.T0099, p_NomBase, My.Resources.T0100, p_RepertoireBackup, p_FichierBackup,
                   My.Resources.T0101 _
                                   }
        Dim Commande_Backup As String = String.Concat(Script)

        ' The report file is placed in the same prepared folder as the backup file.
        Script = {My.Resources.T0102, JobName, My.Resources.T0103, DT_Owner, My.Resources.T0104,
                   Commande_Backup, My.Resources.T0105, p_RepertoireBackup, p_FichierRapport,
                   My.Resources.T0106 _
                                   }
        Str = String.Concat(Script)
        al_ScriptTool.Add(Str)

        Str = My.Resources.T0108 + JobName + My.Resources.T0109
        al_ScriptTool.Add(Str)
        Str = My.Resources.T0110 + p_NomBase
        al_ScriptTool.Add(Str)
    End Sub

    ''' <summary>
    ''' Takes the job name as given rather than deriving it, so callers can pass a Get_JobName
    ''' result or any other name.
    ''' </summary>
    Public Shared Sub LoadScript_DeleteJob_BackupBase(ByVal p_NomBase As String, ByVal p_JobName As String)
        Dim Str As String

        al_ScriptTool = New ArrayList
        Str = My.Resources.T0107
        al_ScriptTool.Add(Str)

        Str = My.Resources.T0111 & p_JobName & My.Resources.T0112
        al_ScriptTool.Add(Str)
        Str = My.Resources.T01012 + p_NomBase
        al_ScriptTool.Add(Str)
    End Sub
    ''' <summary>
    ''' Produces one entry with the database name between two fixed fragments.
    ''' </summary>
    Public Shared Sub LoadScript_ShrinkBase(ByVal p_NomBase As String)
        al_ScriptTool = New ArrayList
        Dim Str As String = My.Resources.T01106 & p_NomBase & My.Resources.T0113
        al_ScriptTool.Add(Str)
    End Sub
    ''' <summary>
    ''' Produces three entries: one ending with the database name, one fixed fragment, and one long
    ''' fixed block.
    ''' </summary>
    Public Shared Sub LoadScript_Reorganize_Or_rebuild_All_Indexes(ByVal p_NomBase As String)
        al_ScriptTool = New ArrayList
        Dim Str As String = My.Resources.T01069 & p_NomBase
        al_ScriptTool.Add(Str)

        Str = My.Resources.T01070
        al_ScriptTool.Add(Str)

        ' The block's text follows the order of these appends, which is not the numeric order of
        ' the resource names (T01107 sits between T01083 and T01084), so keep the sequence as
        ' written.
        Str = My.Resources.T01071
        Str += My.Resources.T01072
        Str += My.Resources.T01073
        Str += My.Resources.T01074
        Str += My.Resources.T01075
        Str += My.Resources.T01076
        Str += My.Resources.T01077
        Str += My.Resources.T01078
        Str += My.Resources.T01079
        Str += My.Resources.T01080
        Str += My.Resources.T01081
        Str += My.Resources.T01082
        Str += My.Resources.T01083
        Str += My.Resources.T01107
        Str += My.Resources.T01084
        Str += My.Resources.T01085
        Str += My.Resources.T01086
        Str += My.Resources.T01087
        Str += My.Resources.T01088
        Str += My.Resources.T01089
        Str += My.Resources.T01090
        Str += My.Resources.T01091
        Str += My.Resources.T01092
        Str += My.Resources.T01093
        Str += My.Resources.T01094
        Str += My.Resources.T01095
        Str += My.Resources.T01096
        Str += My.Resources.T01097
        Str += My.Resources.T01098
        Str += My.Resources.T01099
        Str += My.Resources.T010100
        Str += My.Resources.T010101
        Str += My.Resources.T010102
        Str += My.Resources.T010103
        Str += My.Resources.T010104
        Str += My.Resources.T010105
        Str += My.Resources.T010106
        Str += My.Resources.T010107
        Str += My.Resources.T010108
        Str += My.Resources.T010109
        Str += My.Resources.T010110
        Str += My.Resources.T010111
        Str += My.Resources.T010112
        Str += My.Resources.T010113
        Str += My.Resources.T010114
        Str += My.Resources.T010115
        al_ScriptTool.Add(Str)
    End Sub

#End Region

    ''' <summary>
    ''' Nothing until the first LoadScript_ call; afterwards it holds only the strings of the most
    ''' recent call, and all callers share this one list.
    ''' </summary>
    Public Shared al_ScriptTool As ArrayList
End Class
