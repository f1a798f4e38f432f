''' <summary>
''' Helpers shared by the control tests.
''' </summary>
Friend Module Outils

    ''' <summary>
    ''' Shows the test form p_oForm (under Xvfb) and lets its messages run.
    ''' </summary>
    Friend Function f_Ouvrir(Of T As Form)(ByVal p_oForm As T) As T
        p_oForm.Show()
        Application.DoEvents()
        Return p_oForm
    End Function

End Module
