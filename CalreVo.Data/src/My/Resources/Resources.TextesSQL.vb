Namespace My.Resources

    Partial Friend Module Resources

#Region "Textes SQL masqués"
        ' SQL texts of SQLServerTool. The sources hide them and hold no .resx for them: none is
        ' filled in, reaching one throws.

        Friend ReadOnly Property T0056() As String
            Get
                ' Reading the property never yields a string: the getter builds a new
                ' claTexteMasqueException on each read. Its argument joins "My.Resources." to the
                ' property's own name, so the message tells which entry was asked for, here
                ' "My.Resources.T0056".
                Throw New claTexteMasqueException("My.Resources.T0056")
            End Get
        End Property

        ''' <summary>
        ''' Because the throw happens inside the getter, any expression that reads T0057 fails at
        ''' that point. Used as an argument, as in String.Format(T0057, x), it throws while the
        ''' arguments are evaluated, before the called method starts.
        ''' </summary>
        Friend ReadOnly Property T0057() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0057")
            End Get
        End Property

        ''' <summary>
        ''' Members of a Module are shared and reachable as My.Resources.T0058 without naming
        ''' Resources, so every caller in the assembly runs this same getter. Friend keeps it out of
        ''' other assemblies.
        ''' </summary>
        Friend ReadOnly Property T0058() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0058")
            End Get
        End Property

        Friend ReadOnly Property T0059() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0059")
            End Get
        End Property

        Friend ReadOnly Property T0060() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0060")
            End Get
        End Property

        ''' <summary>
        ''' Nothing is kept between reads: a second read of T0064 after a caught exception throws
        ''' again with the same text, so a retry loop around it cannot succeed.
        ''' </summary>
        Friend ReadOnly Property T0064() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0064")
            End Get
        End Property

        Friend ReadOnly Property T0065() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0065")
            End Get
        End Property

        Friend ReadOnly Property T0066() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0066")
            End Get
        End Property

        Friend ReadOnly Property T0067() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0067")
            End Get
        End Property

        Friend ReadOnly Property T0068() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0068")
            End Get
        End Property

        Friend ReadOnly Property T0069() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0069")
            End Get
        End Property

        ''' <summary>
        ''' A caller that wraps a read in Try...Catch on Exception will catch this one too. Code
        ''' that must tell it apart from a database error can catch claTexteMasqueException by type
        ''' ahead of broader handlers.
        ''' </summary>
        Friend ReadOnly Property T0070() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0070")
            End Get
        End Property

        Friend ReadOnly Property T0071() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0071")
            End Get
        End Property

        Friend ReadOnly Property T0072() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0072")
            End Get
        End Property

        Friend ReadOnly Property T0073() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0073")
            End Get
        End Property

        ''' <summary>
        ''' The declared type is String, so callers compile as though text comes back; only running
        ''' the getter shows that none does.
        ''' </summary>
        Friend ReadOnly Property T0074() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0074")
            End Get
        End Property

        Friend ReadOnly Property T0075() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0075")
            End Get
        End Property

        Friend ReadOnly Property T0076() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0076")
            End Get
        End Property

        Friend ReadOnly Property T0077() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0077")
            End Get
        End Property

        Friend ReadOnly Property T0078() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0078")
            End Get
        End Property

        Friend ReadOnly Property T0079() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0079")
            End Get
        End Property

        Friend ReadOnly Property T0080() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0080")
            End Get
        End Property

        Friend ReadOnly Property T0081() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0081")
            End Get
        End Property

        Friend ReadOnly Property T0082() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0082")
            End Get
        End Property

        Friend ReadOnly Property T0083() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0083")
            End Get
        End Property

        Friend ReadOnly Property T0084() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0084")
            End Get
        End Property

        Friend ReadOnly Property T0085() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0085")
            End Get
        End Property

        ''' <summary>
        ''' Names are matched whole, not by prefix, so T0086, T0089 and the T01 entries below are
        ''' separate properties. A new getter needs both its name and the same name inside its
        ''' message string.
        ''' </summary>
        Friend ReadOnly Property T0086() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0086")
            End Get
        End Property

        Friend ReadOnly Property T0089() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0089")
            End Get
        End Property

        Friend ReadOnly Property T0090() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0090")
            End Get
        End Property

        Friend ReadOnly Property T0091() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0091")
            End Get
        End Property

        Friend ReadOnly Property T0095() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0095")
            End Get
        End Property

        Friend ReadOnly Property T0096() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0096")
            End Get
        End Property

        Friend ReadOnly Property T0097() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0097")
            End Get
        End Property

        Friend ReadOnly Property T0098() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0098")
            End Get
        End Property

        Friend ReadOnly Property T0099() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0099")
            End Get
        End Property

        ''' <summary>
        ''' Inspecting the module in a debugger evaluates these getters, so a watch window shows
        ''' this exception for each entry instead of a value.
        ''' </summary>
        Friend ReadOnly Property T0100() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0100")
            End Get
        End Property

        Friend ReadOnly Property T0101() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0101")
            End Get
        End Property

        Friend ReadOnly Property T0102() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0102")
            End Get
        End Property

        Friend ReadOnly Property T0103() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0103")
            End Get
        End Property

        Friend ReadOnly Property T0104() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0104")
            End Get
        End Property

        Friend ReadOnly Property T0105() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0105")
            End Get
        End Property

        Friend ReadOnly Property T0106() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0106")
            End Get
        End Property

        Friend ReadOnly Property T0107() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0107")
            End Get
        End Property

        Friend ReadOnly Property T0108() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0108")
            End Get
        End Property

        Friend ReadOnly Property T0109() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0109")
            End Get
        End Property

        Friend ReadOnly Property T0110() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0110")
            End Get
        End Property

        Friend ReadOnly Property T0111() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0111")
            End Get
        End Property

        Friend ReadOnly Property T0112() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0112")
            End Get
        End Property

        Friend ReadOnly Property T0113() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T0113")
            End Get
        End Property

        ''' <summary>
        ''' T01012 is unrelated to T0101 despite the shared start. T0101, T01012 and T010101 are
        ''' three distinct properties, and their message strings differ by the full name.
        ''' </summary>
        Friend ReadOnly Property T01012() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01012")
            End Get
        End Property

        Friend ReadOnly Property T01069() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01069")
            End Get
        End Property

        Friend ReadOnly Property T01070() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01070")
            End Get
        End Property

        Friend ReadOnly Property T01071() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01071")
            End Get
        End Property

        Friend ReadOnly Property T01072() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01072")
            End Get
        End Property

        Friend ReadOnly Property T01073() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01073")
            End Get
        End Property

        Friend ReadOnly Property T01074() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01074")
            End Get
        End Property

        Friend ReadOnly Property T01075() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01075")
            End Get
        End Property

        Friend ReadOnly Property T01076() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01076")
            End Get
        End Property

        Friend ReadOnly Property T01077() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01077")
            End Get
        End Property

        Friend ReadOnly Property T01078() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01078")
            End Get
        End Property

        Friend ReadOnly Property T01079() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01079")
            End Get
        End Property

        Friend ReadOnly Property T01080() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01080")
            End Get
        End Property

        Friend ReadOnly Property T01081() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01081")
            End Get
        End Property

        Friend ReadOnly Property T01082() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01082")
            End Get
        End Property

        Friend ReadOnly Property T01083() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01083")
            End Get
        End Property

        Friend ReadOnly Property T01084() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01084")
            End Get
        End Property

        Friend ReadOnly Property T01085() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01085")
            End Get
        End Property

        Friend ReadOnly Property T01086() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01086")
            End Get
        End Property

        Friend ReadOnly Property T01087() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01087")
            End Get
        End Property

        Friend ReadOnly Property T01088() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01088")
            End Get
        End Property

        Friend ReadOnly Property T01089() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01089")
            End Get
        End Property

        Friend ReadOnly Property T01090() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01090")
            End Get
        End Property

        Friend ReadOnly Property T01091() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01091")
            End Get
        End Property

        Friend ReadOnly Property T01092() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01092")
            End Get
        End Property

        Friend ReadOnly Property T01093() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01093")
            End Get
        End Property

        Friend ReadOnly Property T01094() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01094")
            End Get
        End Property

        Friend ReadOnly Property T01095() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01095")
            End Get
        End Property

        Friend ReadOnly Property T01096() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01096")
            End Get
        End Property

        Friend ReadOnly Property T01097() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01097")
            End Get
        End Property

        Friend ReadOnly Property T01098() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01098")
            End Get
        End Property

        Friend ReadOnly Property T01099() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01099")
            End Get
        End Property

        ''' <summary>
        ''' Order in this region has no effect. Each property is independent and is bound by name
        ''' when the caller is compiled, so T01106 placed between T01099 and T010100 carries no
        ''' meaning.
        ''' </summary>
        Friend ReadOnly Property T01106() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01106")
            End Get
        End Property

        Friend ReadOnly Property T01107() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T01107")
            End Get
        End Property

        ''' <summary>
        ''' Six-digit names such as T010100 are distinct from the four-digit T0100. A caller that
        ''' drops a digit binds to the other entry, which throws with that other name in its
        ''' message, so the exception text shows which one was actually read.
        ''' </summary>
        Friend ReadOnly Property T010100() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010100")
            End Get
        End Property

        Friend ReadOnly Property T010101() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010101")
            End Get
        End Property

        Friend ReadOnly Property T010102() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010102")
            End Get
        End Property

        Friend ReadOnly Property T010103() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010103")
            End Get
        End Property

        Friend ReadOnly Property T010104() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010104")
            End Get
        End Property

        Friend ReadOnly Property T010105() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010105")
            End Get
        End Property

        Friend ReadOnly Property T010106() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010106")
            End Get
        End Property

        Friend ReadOnly Property T010107() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010107")
            End Get
        End Property

        Friend ReadOnly Property T010108() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010108")
            End Get
        End Property

        Friend ReadOnly Property T010109() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010109")
            End Get
        End Property

        Friend ReadOnly Property T010110() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010110")
            End Get
        End Property

        Friend ReadOnly Property T010111() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010111")
            End Get
        End Property

        Friend ReadOnly Property T010112() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010112")
            End Get
        End Property

        Friend ReadOnly Property T010113() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010113")
            End Get
        End Property

        Friend ReadOnly Property T010114() As String
            Get
                Throw New claTexteMasqueException("My.Resources.T010114")
            End Get
        End Property

        Friend ReadOnly Property T010115() As String
            Get
                ' This is the last entry of the region. As in every getter above, its message
                ' string repeats the property name exactly, which keeps the reported name in step
                ' with the member that was read. A new entry copied from here needs both
                ' occurrences changed.
                Throw New claTexteMasqueException("My.Resources.T010115")
            End Get
        End Property
#End Region

    End Module

End Namespace
