' Orders stInformationScript objects for sorting, comparing four keys in turn: the application
' version string, the application revision number, the result version string and the result
' revision number. Each key is checked only when every earlier key ties, and the first difference
' decides the order. Version strings are parsed as System.Version, so they compare by numeric
' components. A version that cannot be parsed sorts before one that can.
Imports System.Data.SqlClient
Imports System.Security.Cryptography


Public Class stInformationScriptComparer
    Implements System.Collections.Generic.IComparer(Of stInformationScript)

    ''' <summary>
    ''' Returns -1, 0 or 1, as IComparer expects.
    ''' </summary>
    Public Function Compare(ByVal x As stInformationScript, ByVal y As stInformationScript) As Integer _
        Implements System.Collections.Generic.IComparer(Of stInformationScript).Compare

        Dim intResultat As Integer

        Dim claVersionApplicationX, claVersionApplicationY As Version

        claVersionApplicationX = New Version
        claVersionApplicationY = New Version

        intResultat = 0

        ' Nothing sorts before any script, and two Nothing values count as equal.
        If x Is Nothing Then

            If y Is Nothing Then
                Return 0
            Else
                Return -1
            End If

        Else

            If y Is Nothing Then
                Return 1

            Else

                '------------- Numéro de version pour l'application -------------

                If Version.TryParse(x.strNumVersionApplication, claVersionApplicationX) Then

                    ' Parsed versions compare component by component, so "1.10" ranks above "1.2"
                    ' because Minor 10 > 2, where a plain string comparison would put it first.
                    If Version.TryParse(y.strNumVersionApplication, claVersionApplicationY) Then

                        ' Equal versions return nothing here, so the decision falls to the
                        ' revision number.
                        If claVersionApplicationX > claVersionApplicationY Then
                            Return 1

                        Else
                            If claVersionApplicationX < claVersionApplicationY Then
                                Return -1

                            End If

                        End If

                    Else
                        ' x parsed but y did not, so y comes first.
                        Return 1

                    End If

                Else
                    ' x comes first when its application version cannot be read and y's can;
                    ' two unreadable versions rank equal on this key.
                    If Version.TryParse(y.strNumVersionApplication, claVersionApplicationY) Then
                        Return -1
                    End If

                End If

                '------------- Numéro de révision pour l'application -------------

                If x.intNumRevisionApplication < y.intNumRevisionApplication Then
                    ' Reached only when the application versions tie, including when both are
                    ' unreadable; the lower revision comes first.
                    Return -1
                Else
                    If x.intNumRevisionApplication > y.intNumRevisionApplication Then
                        Return 1
                    End If
                End If

                '------------- Numéro de version pour le résultat -------------

                If Version.TryParse(x.strNumVersionResultat, claVersionApplicationX) Then

                    ' Reuses the same Version variables; TryParse overwrites them, so the
                    ' application values are not carried over.
                    If Version.TryParse(y.strNumVersionResultat, claVersionApplicationY) Then

                        If claVersionApplicationX > claVersionApplicationY Then
                            Return 1

                        Else
                            If claVersionApplicationX < claVersionApplicationY Then
                                Return -1

                            End If

                        End If

                    Else
                        Return 1

                    End If

                Else
                    ' Same rule as for the application version: an unreadable result version sorts
                    ' first.
                    If Version.TryParse(y.strNumVersionResultat, claVersionApplicationY) Then
                        Return -1
                    End If

                End If

                '------------- Numéro de révision pour le résultat -------------

                If x.intNumRevisionResultat < y.intNumRevisionResultat Then
                    ' Last key; a lower result revision comes first.
                    Return -1
                Else
                    If x.intNumRevisionResultat > y.intNumRevisionResultat Then
                        Return 1
                    End If
                End If

            End If

        End If

        ' Still 0, reached only when all four keys tie.
        Return intResultat

    End Function

End Class
