Imports System.IO
Imports System.Text

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Écriture d'un fichier CSV valeur par valeur. Une valeur qui contient le séparateur, un
    ''' guillemet ou un saut de ligne est mise entre guillemets, ses guillemets doublés.
    ''' </summary>
    Public Class claCsvStreamWriter

#Region " Déclarations "

        Private _oEcrivain As StreamWriter
        Private _strSeparateur As String
        Private _blnDebutLigne As Boolean = True

#End Region

#Region " Constructeur "

        ''' <summary>
        ''' Crée (ou remplace) le fichier p_strFichier, en UTF-8 ; p_strSeparateur sépare les valeurs.
        ''' </summary>
        Public Sub New(ByVal p_strFichier As String, ByVal p_strSeparateur As String)
            _oEcrivain = New StreamWriter(p_strFichier, False, New UTF8Encoding(True))
            _strSeparateur = p_strSeparateur
        End Sub

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Ajoute une valeur à la ligne courante ; un nombre ou une date est mis en forme selon
        ''' p_strFormat (sinon selon la culture courante), Nothing et DBNull donnent une valeur vide.
        ''' </summary>
        Public Sub AddValue(ByVal p_oValeur As Object, Optional ByVal p_strFormat As String = Nothing)
            Dim l_strValeur As String

            If p_oValeur Is Nothing OrElse p_oValeur Is DBNull.Value Then
                l_strValeur = ""
            ElseIf p_strFormat IsNot Nothing AndAlso TypeOf p_oValeur Is IFormattable Then
                l_strValeur = CType(p_oValeur, IFormattable).ToString(p_strFormat, Nothing)
            ElseIf TypeOf p_oValeur Is Date Then
                ' Une date sans heure s'écrit sans heure
                Dim l_dteValeur As Date = CDate(p_oValeur)
                l_strValeur = If(l_dteValeur = l_dteValeur.Date, l_dteValeur.ToShortDateString, l_dteValeur.ToString)
            Else
                l_strValeur = Convert.ToString(p_oValeur)
            End If

            If Not _blnDebutLigne Then _oEcrivain.Write(_strSeparateur)
            _oEcrivain.Write(f_Proteger(l_strValeur))
            _blnDebutLigne = False
        End Sub

        ''' <summary>
        ''' Termine la ligne courante.
        ''' </summary>
        Public Sub NewLine()
            _oEcrivain.Write(ControlChars.CrLf)
            _blnDebutLigne = True
        End Sub

        ''' <summary>
        ''' Écrit ce qui reste et ferme le fichier.
        ''' </summary>
        Public Sub Close()
            _oEcrivain.Close()
        End Sub

        ' Met la valeur entre guillemets si elle contient le séparateur, un guillemet ou un saut de ligne
        Private Function f_Proteger(ByVal p_strValeur As String) As String
            If p_strValeur.Contains(_strSeparateur) OrElse p_strValeur.IndexOfAny(New Char() {""""c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
                Return """" & p_strValeur.Replace("""", """""") & """"
            End If
            Return p_strValeur
        End Function

#End Region

    End Class

End Namespace
