' Stand-in for the outside network-share helper (Share, ShareCollection, ShareType) that the
' export, import and backup settings use to store a folder as a path other computers can reach:
' a folder under a share of this computer becomes \\computer\share\..., a folder on a mapped
' network drive becomes its UNC path, any other path stays as it is.
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Winforms.Components.Reseau

    ''' <summary>
    ''' Kind of a share. The spellings the callers use for a folder share are aliases of DISKTREE.
    ''' </summary>
    Public Enum ShareType
        ''' <summary>A folder shared by this computer.</summary>
        DISKTREE = 0
        ''' <summary>A device shared by this computer.</summary>
        DEVICE = 2
        ''' <summary>A share of another computer.</summary>
        SERVER = 4
        DISK = DISKTREE
        FolderShareOnLocalComputer = DISKTREE
        FolderShareOnOtherComputer = SERVER
    End Enum

    ''' <summary>
    ''' A share: its computer, its name, the local folder it shares and its kind. ToString gives
    ''' its network path, \\computer\name.
    ''' </summary>
    Public Class Share

        Private _strServeur As String
        Private _strNom As String
        Private _strPath As String
        Private _eShareType As ShareType

        Public Sub New(ByVal p_strServeur As String, ByVal p_strNom As String, ByVal p_strPath As String, ByVal p_eShareType As ShareType)
            _strServeur = p_strServeur
            _strNom = p_strNom
            _strPath = If(p_strPath, String.Empty)
            _eShareType = p_eShareType
        End Sub

        ''' <summary>Local folder the share stands for.</summary>
        Public ReadOnly Property Path As String
            Get
                Return _strPath
            End Get
        End Property

        Public ReadOnly Property ShareType As ShareType
            Get
                Return _eShareType
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "\\" & _strServeur & "\" & _strNom
        End Function

    End Class

    Public NotInheritable Class ShareCollection

        <DllImport("mpr.dll", CharSet:=CharSet.Unicode)>
        Private Shared Function WNetGetConnection(ByVal p_strLocal As String, ByVal p_oDistant As StringBuilder, ByRef p_intLongueur As Integer) As Integer
        End Function

        Private Sub New()
        End Sub

        Private Shared ReadOnly Property EstWindows As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT
            End Get
        End Property

#Region "Partages locaux"

        ''' <summary>
        ''' The share of this computer holding p_strChemin (the one with the longest folder when
        ''' several do), or Nothing when no share holds it or p_strChemin is already a network path.
        ''' </summary>
        Public Shared Function PathToShare(ByVal p_strChemin As String) As Share
            If String.IsNullOrEmpty(p_strChemin) OrElse f_EstUnc(p_strChemin) Then Return Nothing
            Dim l_oTrouve As Share = Nothing
            For Each l_oShare As Share In f_PartagesLocaux()
                If f_Contient(l_oShare.Path, p_strChemin) AndAlso (l_oTrouve Is Nothing OrElse l_oShare.Path.Length > l_oTrouve.Path.Length) Then
                    l_oTrouve = l_oShare
                End If
            Next
            Return l_oTrouve
        End Function

        ''' <summary>True when p_strChemin is p_strDossier or lies under it.</summary>
        Private Shared Function f_Contient(ByVal p_strDossier As String, ByVal p_strChemin As String) As Boolean
            If p_strDossier.Length = 0 Then Return False
            Dim l_eComparaison As StringComparison = If(EstWindows, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
            Dim l_strDossier As String = p_strDossier.TrimEnd("\"c, "/"c)
            If Not p_strChemin.StartsWith(l_strDossier, l_eComparaison) Then Return False
            Return p_strChemin.Length = l_strDossier.Length OrElse p_strChemin(l_strDossier.Length) = "\"c OrElse p_strChemin(l_strDossier.Length) = "/"c
        End Function

        ''' <summary>
        ''' Folder and device shares of this computer: from WMI on Windows, from the Samba
        ''' configuration (smb.conf and user shares) elsewhere. Administrative shares are left out.
        ''' </summary>
        Private Shared Function f_PartagesLocaux() As List(Of Share)
            Dim l_lstShares As New List(Of Share)
            Dim l_strMachine As String = Environment.MachineName
            If EstWindows Then
                Using l_oRecherche As New ManagementObjectSearcher("SELECT Name, Path, Type FROM Win32_Share")
                    For Each l_oPartage As ManagementObject In l_oRecherche.Get()
                        Dim l_lngType As Long = Convert.ToInt64(l_oPartage("Type"))
                        If l_lngType = ShareType.DISKTREE OrElse l_lngType = ShareType.DEVICE Then
                            l_lstShares.Add(New Share(l_strMachine, CStr(l_oPartage("Name")), CStr(l_oPartage("Path")), CType(l_lngType, ShareType)))
                        End If
                    Next
                End Using
                Return l_lstShares
            End If
            f_LireSamba("/etc/samba/smb.conf", l_strMachine, l_lstShares)
            If Directory.Exists("/var/lib/samba/usershares") Then
                For Each l_strFichier As String In Directory.GetFiles("/var/lib/samba/usershares")
                    f_LireSamba(l_strFichier, l_strMachine, l_lstShares, IO.Path.GetFileName(l_strFichier))
                Next
            End If
            Return l_lstShares
        End Function

        ''' <summary>
        ''' Reads the shares of a Samba file: "[name]" sections with a "path = ..." line (a user
        ''' share file has no section: its name is p_strNom). Printers and [global] are skipped.
        ''' </summary>
        Private Shared Sub f_LireSamba(ByVal p_strFichier As String, ByVal p_strMachine As String, ByVal p_lstShares As List(Of Share), Optional ByVal p_strNom As String = Nothing)
            If Not File.Exists(p_strFichier) Then Exit Sub
            Dim l_strNom As String = p_strNom
            Dim l_strChemin As String = Nothing
            Dim l_blnImprimante As Boolean = False
            Dim l_oAjouter As Action = Sub()
                                           If l_strNom IsNot Nothing AndAlso l_strChemin IsNot Nothing AndAlso Not l_blnImprimante AndAlso Not l_strNom.Equals("global", StringComparison.OrdinalIgnoreCase) Then
                                               p_lstShares.Add(New Share(p_strMachine, l_strNom, l_strChemin, ShareType.DISKTREE))
                                           End If
                                       End Sub
            For Each l_strLigne As String In File.ReadAllLines(p_strFichier)
                Dim l_strTexte As String = l_strLigne.Trim()
                If l_strTexte.Length = 0 OrElse l_strTexte.StartsWith("#") OrElse l_strTexte.StartsWith(";") Then Continue For
                If l_strTexte.StartsWith("[") AndAlso l_strTexte.EndsWith("]") Then
                    l_oAjouter()
                    l_strNom = l_strTexte.Substring(1, l_strTexte.Length - 2).Trim()
                    l_strChemin = Nothing
                    l_blnImprimante = False
                    Continue For
                End If
                Dim l_intEgal As Integer = l_strTexte.IndexOf("="c)
                If l_intEgal <= 0 Then Continue For
                Dim l_strCle As String = l_strTexte.Substring(0, l_intEgal).Trim().ToLowerInvariant()
                Dim l_strValeur As String = l_strTexte.Substring(l_intEgal + 1).Trim()
                If l_strCle = "path" Then l_strChemin = l_strValeur
                If (l_strCle = "printable" OrElse l_strCle = "print ok") AndAlso l_strValeur.ToLowerInvariant() = "yes" Then l_blnImprimante = True
            Next
            l_oAjouter()
        End Sub

#End Region

#Region "Lecteurs réseau"

        Private Shared Function f_EstUnc(ByVal p_strChemin As String) As Boolean
            Return p_strChemin.StartsWith("\\") OrElse p_strChemin.StartsWith("//")
        End Function

        ''' <summary>
        ''' p_strChemin in its UNC form when it lies on a network drive (a mapped drive letter on
        ''' Windows, a mounted SMB share elsewhere); otherwise p_strChemin unchanged.
        ''' </summary>
        Public Shared Function PathToUnc(ByVal p_strChemin As String) As String
            If String.IsNullOrEmpty(p_strChemin) OrElse f_EstUnc(p_strChemin) Then Return p_strChemin
            If EstWindows Then
                If p_strChemin.Length < 2 OrElse p_strChemin(1) <> ":"c Then Return p_strChemin
                Dim l_oDistant As New StringBuilder(512)
                Dim l_intLongueur As Integer = l_oDistant.Capacity
                If WNetGetConnection(p_strChemin.Substring(0, 2), l_oDistant, l_intLongueur) <> 0 Then Return p_strChemin
                Return l_oDistant.ToString().TrimEnd("\"c) & p_strChemin.Substring(2)
            End If
            If Not File.Exists("/proc/mounts") Then Return p_strChemin
            ' "//server/share /mount/point cifs ...": the longest mount point holding the path
            Dim l_strMontage As String = Nothing
            Dim l_strPartage As String = Nothing
            For Each l_strLigne As String In File.ReadAllLines("/proc/mounts")
                Dim l_tChamps() As String = l_strLigne.Split(" "c)
                If l_tChamps.Length < 3 OrElse Not l_tChamps(0).StartsWith("//") Then Continue For
                If Not (l_tChamps(2) = "cifs" OrElse l_tChamps(2) = "smb3" OrElse l_tChamps(2) = "smbfs") Then Continue For
                Dim l_strPoint As String = l_tChamps(1).Replace("\040", " ")
                If f_Contient(l_strPoint, p_strChemin) AndAlso (l_strMontage Is Nothing OrElse l_strPoint.Length > l_strMontage.Length) Then
                    l_strMontage = l_strPoint
                    l_strPartage = l_tChamps(0).Replace("\040", " ")
                End If
            Next
            If l_strMontage Is Nothing Then Return p_strChemin
            Return (l_strPartage & p_strChemin.Substring(l_strMontage.TrimEnd("/"c).Length)).Replace("/"c, "\"c)
        End Function

#End Region

    End Class

End Namespace
