' Stand-in for the Windows Script Host object model (IWshRuntimeLibrary COM interop) that frmMain
' uses to put a shortcut to a planning on the desktop: WshShell.CreateShortcut gives a
' WshShortcut whose Save writes a Windows shell link (.lnk) file.
Imports System.IO
Imports System.Text

Namespace IWshRuntimeLibrary

    Public Class WshShell

        ''' <summary>A shortcut to be saved as p_strFichier (nothing is written before Save).</summary>
        Public Function CreateShortcut(ByVal p_strFichier As String) As WshShortcut
            Return New WshShortcut(p_strFichier)
        End Function

    End Class

    Public Class WshShortcut

#Region "Déclarations"

        Private Const FLAG_HAS_LINK_INFO As Integer = &H2
        Private Const FLAG_HAS_ARGUMENTS As Integer = &H20
        Private Const FLAG_IS_UNICODE As Integer = &H80
        Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
        Private Const DRIVE_FIXED As Integer = 3
        Private Const SW_SHOWNORMAL As Integer = 1

        Private _strFullName As String
        Private _strTargetPath As String = String.Empty
        Private _strArguments As String = String.Empty

#End Region

        Friend Sub New(ByVal p_strFichier As String)
            _strFullName = p_strFichier
        End Sub

#Region "Propriétés"

        ''' <summary>Program or document the shortcut starts.</summary>
        Public Property TargetPath As String
            Get
                Return _strTargetPath
            End Get
            Set(ByVal p_value As String)
                _strTargetPath = If(p_value, String.Empty)
            End Set
        End Property

        ''' <summary>Command-line arguments given to the target.</summary>
        Public Property Arguments As String
            Get
                Return _strArguments
            End Get
            Set(ByVal p_value As String)
                _strArguments = If(p_value, String.Empty)
            End Set
        End Property

#End Region

#Region "Enregistrement"

        ''' <summary>
        ''' Writes the shortcut as a shell link file: the header (with the target's times, size
        ''' and attributes when it exists), the link information holding the target's local path,
        ''' and the arguments. An existing file is replaced.
        ''' </summary>
        Public Sub Save()
            Dim l_intFlags As Integer = FLAG_HAS_LINK_INFO Or FLAG_IS_UNICODE
            If _strArguments.Length > 0 Then l_intFlags = l_intFlags Or FLAG_HAS_ARGUMENTS
            Dim l_oCible As New FileInfo(_strTargetPath)
            Using l_oFlux As New MemoryStream(), l_oEcrivain As New BinaryWriter(l_oFlux)
                ' ShellLinkHeader
                l_oEcrivain.Write(&H4C)
                l_oEcrivain.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray())
                l_oEcrivain.Write(l_intFlags)
                l_oEcrivain.Write(If(l_oCible.Exists, CInt(l_oCible.Attributes), FILE_ATTRIBUTE_NORMAL))
                l_oEcrivain.Write(If(l_oCible.Exists, l_oCible.CreationTimeUtc.ToFileTimeUtc(), 0L))
                l_oEcrivain.Write(If(l_oCible.Exists, l_oCible.LastAccessTimeUtc.ToFileTimeUtc(), 0L))
                l_oEcrivain.Write(If(l_oCible.Exists, l_oCible.LastWriteTimeUtc.ToFileTimeUtc(), 0L))
                l_oEcrivain.Write(If(l_oCible.Exists, CInt(Math.Min(l_oCible.Length, Integer.MaxValue)), 0))
                l_oEcrivain.Write(0)                 ' IconIndex
                l_oEcrivain.Write(SW_SHOWNORMAL)
                l_oEcrivain.Write(CShort(0))         ' HotKey
                l_oEcrivain.Write(CShort(0))
                l_oEcrivain.Write(0)
                l_oEcrivain.Write(0)
                ' LinkInfo: volume and local base path, in ANSI and in Unicode
                Dim l_tCheminAnsi() As Byte = f_Terminer(Encoding.Default.GetBytes(_strTargetPath), 1)
                Dim l_tCheminUnicode() As Byte = f_Terminer(Encoding.Unicode.GetBytes(_strTargetPath), 2)
                Dim l_tVolume() As Byte = f_VolumeId()
                Const TAILLE_ENTETE As Integer = &H24
                Dim l_intVolume As Integer = TAILLE_ENTETE
                Dim l_intChemin As Integer = l_intVolume + l_tVolume.Length
                Dim l_intSuffixe As Integer = l_intChemin + l_tCheminAnsi.Length
                Dim l_intCheminUnicode As Integer = l_intSuffixe + 1
                Dim l_intSuffixeUnicode As Integer = l_intCheminUnicode + l_tCheminUnicode.Length
                l_oEcrivain.Write(l_intSuffixeUnicode + 2)   ' LinkInfoSize
                l_oEcrivain.Write(TAILLE_ENTETE)
                l_oEcrivain.Write(1)                          ' VolumeIDAndLocalBasePath
                l_oEcrivain.Write(l_intVolume)
                l_oEcrivain.Write(l_intChemin)
                l_oEcrivain.Write(0)                          ' no network path
                l_oEcrivain.Write(l_intSuffixe)
                l_oEcrivain.Write(l_intCheminUnicode)
                l_oEcrivain.Write(l_intSuffixeUnicode)
                l_oEcrivain.Write(l_tVolume)
                l_oEcrivain.Write(l_tCheminAnsi)
                l_oEcrivain.Write(CByte(0))                   ' empty common path suffix
                l_oEcrivain.Write(l_tCheminUnicode)
                l_oEcrivain.Write(CShort(0))
                ' StringData: the arguments, counted in characters
                If _strArguments.Length > 0 Then
                    l_oEcrivain.Write(CShort(_strArguments.Length))
                    l_oEcrivain.Write(Encoding.Unicode.GetBytes(_strArguments))
                End If
                l_oEcrivain.Write(0)                          ' terminal block
                l_oEcrivain.Flush()
                File.WriteAllBytes(_strFullName, l_oFlux.ToArray())
            End Using
        End Sub

        Private Shared Function f_Terminer(ByVal p_tOctets() As Byte, ByVal p_intZeros As Integer) As Byte()
            Dim l_tResultat(p_tOctets.Length + p_intZeros - 1) As Byte
            Array.Copy(p_tOctets, l_tResultat, p_tOctets.Length)
            Return l_tResultat
        End Function

        ''' <summary>VolumeID of a fixed drive without label.</summary>
        Private Shared Function f_VolumeId() As Byte()
            Using l_oFlux As New MemoryStream(), l_oEcrivain As New BinaryWriter(l_oFlux)
                l_oEcrivain.Write(&H11)          ' VolumeIDSize
                l_oEcrivain.Write(DRIVE_FIXED)
                l_oEcrivain.Write(0)             ' DriveSerialNumber
                l_oEcrivain.Write(&H10)          ' VolumeLabelOffset
                l_oEcrivain.Write(CByte(0))      ' empty label
                l_oEcrivain.Flush()
                Return l_oFlux.ToArray()
            End Using
        End Function

#End Region

    End Class

End Namespace
