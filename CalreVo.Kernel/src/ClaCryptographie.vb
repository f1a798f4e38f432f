Imports System.Security.Cryptography
Imports System.Text

Namespace CalreVo.Kernel

    ''' <summary>
    ''' Chiffrement symétrique (AES) de chaînes avec la clé et le vecteur donnés à la création ;
    ''' le texte chiffré est en Base64.
    ''' </summary>
    Public Class ClaCryptographie

#Region " Déclarations "

        Private _tabCle() As Byte
        Private _tabVecteur() As Byte
        Private _strChaineEncryptee As String = ""
        Private _strChaineDecryptee As String = ""

#End Region

#Region " Constructeur "

        ''' <summary>
        ''' p_strCle et p_strVecteur : textes d'où sont tirés la clé (256 bits) et le vecteur
        ''' d'initialisation (128 bits).
        ''' </summary>
        Public Sub New(ByVal p_strCle As String, ByVal p_strVecteur As String)
            Using l_oSha As SHA256 = SHA256.Create()
                _tabCle = l_oSha.ComputeHash(Encoding.UTF8.GetBytes(p_strCle))
                _tabVecteur = l_oSha.ComputeHash(Encoding.UTF8.GetBytes(p_strVecteur)).Take(16).ToArray()
            End Using
        End Sub

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' Résultat du dernier EncrypteChaine réussi.
        ''' </summary>
        Public ReadOnly Property ChaineEncryptee() As String
            Get
                Return _strChaineEncryptee
            End Get
        End Property

        ''' <summary>
        ''' Résultat du dernier DecrypteChaine réussi.
        ''' </summary>
        Public ReadOnly Property ChaineDecryptee() As String
            Get
                Return _strChaineDecryptee
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Chiffre p_strTexte dans ChaineEncryptee ; faux en cas d'échec.
        ''' </summary>
        Public Function EncrypteChaine(ByVal p_strTexte As String) As Boolean
            Try
                Using l_oAes As Aes = Aes.Create(), l_oChiffreur As ICryptoTransform = l_oAes.CreateEncryptor(_tabCle, _tabVecteur)
                    Dim l_tabTexte() As Byte = Encoding.UTF8.GetBytes(If(p_strTexte, ""))

                    _strChaineEncryptee = Convert.ToBase64String(l_oChiffreur.TransformFinalBlock(l_tabTexte, 0, l_tabTexte.Length))
                End Using
                Return True
            Catch ex As CryptographicException
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Déchiffre p_strTexte (Base64) dans ChaineDecryptee ; faux si le texte n'a pas été
        ''' chiffré avec cette clé et ce vecteur.
        ''' </summary>
        Public Function DecrypteChaine(ByVal p_strTexte As String) As Boolean
            Try
                Using l_oAes As Aes = Aes.Create(), l_oDechiffreur As ICryptoTransform = l_oAes.CreateDecryptor(_tabCle, _tabVecteur)
                    Dim l_tabChiffre() As Byte = Convert.FromBase64String(If(p_strTexte, ""))

                    _strChaineDecryptee = Encoding.UTF8.GetString(l_oDechiffreur.TransformFinalBlock(l_tabChiffre, 0, l_tabChiffre.Length))
                End Using
                Return True
            Catch ex As CryptographicException
                Return False
            Catch ex As FormatException
                Return False
            End Try
        End Function

#End Region

    End Class

End Namespace
