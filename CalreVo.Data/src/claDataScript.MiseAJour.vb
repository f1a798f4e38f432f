' Runs an update script read from an XML file: it checks the file's top-level structure, then runs
' numbered steps (ExecuteEtape01 to ExecuteEtape15) in a fixed order, each on a child element
' found with RechercheNoeud. Sections and steps whose element is missing are skipped, and a step
' that returns False ends the whole run with False. Progress is reported through the Progression
' event as a running percentage that is reset to fixed values at some section boundaries. Warnings
' are collected in shared fields by the steps and written to a file next to the script once all
' steps succeed.
Imports System.IO
Imports System.Xml

Partial Public MustInherit Class claDataScript

#Region "Méthodes publiques"

#Region "Générales"

#Region "MAJ Script"

    ''' <summary>
    ''' Returns True once every present step has succeeded, and False when the file is missing, its
    ''' structure does not match, or a checked step fails. Exceptions from loading or from the steps
    ''' are not caught here.
    ''' </summary>
    Public Function Mise_A_Jour(ByVal p_strFichier As String) As Boolean

        Dim l_objXmlSchema As XmlDocument = New XmlDocument
        ' The error text, both journals and the warning count are cleared first, so they only
        ' reflect this run.
        _strLastError = ""
        _strJournal = ""
        _strJournalWarning = ""
        _nbWarnings = 0
        RaiseEvent RazProgression()

        Dim l_intProgression As Integer = 0
        RaiseEvent SetDescription(New DataScriptEventArg(String.Empty))

        If (Not File.Exists(p_strFichier)) Then
            _strLastError = ""
            Return (False)
        End If

        ' An unreadable or malformed file throws from Load rather than returning False.
        l_objXmlSchema.Load(p_strFichier)

        ' The count test comes first so that ChildNodes(1) is only read when it exists; the second
        ' top-level node is taken as the script's root and must carry the expected name.
        If (l_objXmlSchema.ChildNodes.Count < 2 OrElse l_objXmlSchema.ChildNodes(1).Name <> "") Then
            _strLastError = ""
            Return (False)
        End If

        Dim myElement As System.Xml.XmlElement
        myElement = l_objXmlSchema.ChildNodes(1)
        ' The root must have exactly two children with the expected names; only the second is
        ' searched for steps.
        If (myElement.ChildNodes.Count <> 2) Then
            _strLastError = ""
            Return (False)
        End If

        If (myElement.ChildNodes(0).Name <> "") Then
            _strLastError = ""
            Return (False)
        End If

        If (myElement.ChildNodes(1).Name <> "") Then
            _strLastError = ""
            Return (False)
        End If

        Dim l_objNavigator As System.Xml.XmlElement
        l_objNavigator = myElement.ChildNodes(1)

        Dim l_objNavigatorElement As System.Xml.XmlElement
        Dim l_objElement As System.Xml.XmlElement

        ' First section, steps 1 to 4, each worth 5 points when its element is present, so this
        ' section reports at most 20.
        l_objNavigatorElement = RechercheNoeud(l_objNavigator, "")
        If (l_objNavigatorElement IsNot Nothing) Then
            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape01(l_objElement)) Then Return (False)
                l_intProgression = 5
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                ' Unlike the other steps, this result is not checked, so a failure in step 2 does
                ' not stop the run.
                ExecuteEtape02(l_objElement)
                l_intProgression += 5
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape03(l_objElement)) Then Return (False)
                l_intProgression += 5
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape04(l_objElement)) Then Return (False)
                l_intProgression += 5
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))
        End If

        ' Progress is forced to 25 whatever the first section reached, including when it was
        ' absent.
        l_intProgression = 25
        RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

        ' This section sits two levels below the steps node, hence the chained lookups.
        l_objNavigatorElement = RechercheNoeud(l_objNavigator, "")
        l_objNavigatorElement = RechercheNoeud(l_objNavigatorElement, "")
        If (l_objNavigatorElement IsNot Nothing) Then
            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape05(l_objElement)) Then Return (False)
                l_intProgression += 5
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape06(l_objElement)) Then Return (False)
                l_intProgression += 5
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))
        End If

        ' Reset to 40 before the next section, whatever steps 5 and 6 added.
        l_intProgression = 40
        RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

        ' Steps 7 and 8 weigh 10 each, so this section brings progress from 40 to at most 60.
        l_objNavigatorElement = RechercheNoeud(l_objNavigator, "")
        If (l_objNavigatorElement IsNot Nothing) Then
            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape07(l_objElement)) Then Return (False)
                l_intProgression += 10
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape08(l_objElement)) Then Return (False)
                l_intProgression += 10
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))
        End If

        ' Steps 9 to 14 run in order; 9 to 13 add 5 each, taking progress from 60 to at most 85
        ' when all are present.
        l_objNavigatorElement = RechercheNoeud(l_objNavigator, "")
        l_objNavigatorElement = RechercheNoeud(l_objNavigatorElement, "")
        If (l_objNavigatorElement IsNot Nothing) Then
            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape09(l_objElement)) Then Return (False)
                l_intProgression += 5
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape10(l_objElement)) Then Return (False)
                l_intProgression += 5
            End If

            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape11(l_objElement)) Then Return (False)
                l_intProgression += 5
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape12(l_objElement)) Then Return (False)
                l_intProgression += 5
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not Me.ExecuteEtape13(l_objElement)) Then Return (False)
                l_intProgression += 5
            End If

            ' Step 14 can still stop the run but adds nothing to progress.
            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape14(l_objElement)) Then Return (False)
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))
        End If

        l_objNavigatorElement = RechercheNoeud(l_objNavigator, "")
        If (l_objNavigatorElement IsNot Nothing) Then
            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                l_intProgression += 10
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

            l_objElement = RechercheNoeud(l_objNavigatorElement, "")
            If (l_objElement IsNot Nothing) Then
                If (Not ExecuteEtape15(l_objElement)) Then Return (False)
                l_intProgression += 10
            End If
            RaiseEvent Progression(New DataScriptEventArg(l_intProgression))
        End If

        ' Reported as 100 at the end, whatever the running total is.
        l_intProgression = 100
        RaiseEvent Progression(New DataScriptEventArg(l_intProgression))

        ' The warning journal is only written when at least one warning was counted during this
        ' run.
        If (_nbWarnings > 0) Then
            Try
                ' Written to the script's path with its extension changed; any write error is
                ' ignored, so it never changes the result.
                File.WriteAllText(Path.ChangeExtension(p_strFichier, ""), _strJournalWarning)
            Catch

            End Try
        End If

        ' Reaching this point means no checked step returned False, even when warnings were
        ' recorded.
        Return (True)

    End Function

#End Region

#End Region

#End Region

End Class
