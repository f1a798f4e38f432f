Namespace CalreVo.Kernel

    ''' <summary>
    ''' Numéro de version "majeur.mineur.révision..." comparé numéro par numéro
    ''' ("2.10" est plus récent que "2.9" ; un numéro absent vaut 0 : "2.1" = "2.1.0").
    ''' </summary>
    Public Class claVersion
        Implements IComparable

#Region " Déclarations "

        Private _tabNumeros() As Integer

#End Region

#Region " Constructeur "

        ''' <summary>
        ''' p_strVersion : numéros séparés par des points ; ce qui n'est pas un nombre vaut 0.
        ''' </summary>
        Public Sub New(ByVal p_strVersion As String)
            _tabNumeros = If(p_strVersion, "").Trim.Split("."c).Select(Function(s) f_Numero(s)).ToArray()
        End Sub

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Négatif, nul ou positif selon que cette version est antérieure, égale ou postérieure à
        ''' p_oVersion (une claVersion ou son texte).
        ''' </summary>
        Public Function CompareTo(ByVal p_oVersion As Object) As Integer Implements IComparable.CompareTo
            Dim l_oAutre As claVersion = TryCast(p_oVersion, claVersion)

            If l_oAutre Is Nothing Then l_oAutre = New claVersion(Convert.ToString(p_oVersion))
            For l_intIdx As Integer = 0 To Math.Max(_tabNumeros.Length, l_oAutre._tabNumeros.Length) - 1
                Dim l_intComparaison As Integer = f_Numero(_tabNumeros, l_intIdx).CompareTo(f_Numero(l_oAutre._tabNumeros, l_intIdx))

                If l_intComparaison <> 0 Then Return l_intComparaison
            Next
            Return 0
        End Function

        Private Shared Function f_Numero(ByVal p_strNumero As String) As Integer
            Dim l_intNumero As Integer

            If Integer.TryParse(p_strNumero.Trim, l_intNumero) Then Return l_intNumero
            Return 0
        End Function

        Private Shared Function f_Numero(ByVal p_tabNumeros() As Integer, ByVal p_intIdx As Integer) As Integer
            If p_intIdx < p_tabNumeros.Length Then Return p_tabNumeros(p_intIdx)
            Return 0
        End Function

#End Region

    End Class

End Namespace
