Namespace Validate
Module modFiles

#Region " Private Constants and Enums "
    Private Const mcstrNomeModulo As String = "modFiles"
    Private Const mcBarraInv As String = "\"
    Private Const mcDoisPontos As String = ":"
    Private Const mcBarraBarra As String = "\\"

#End Region

#Region " API Declares "

    Private Const FAILED = -1
    Private Const MAX_PATH = 260
    Private Const FILE_ATTRIBUTE_READONLY = &H1
    Private Const FILE_ATTRIBUTE_HIDDEN = &H2
    Private Const FILE_ATTRIBUTE_SYSTEM = &H4
    Private Const FILE_ATTRIBUTE_DIRECTORY = &H10
    Private Const FILE_ATTRIBUTE_ARCHIVE = &H20
    Private Const FILE_ATTRIBUTE_ENCRYPTED = &H40
    Private Const FILE_ATTRIBUTE_NORMAL = &H80
    Private Const FILE_ATTRIBUTE_TEMPORARY = &H100
    Private Const FILE_ATTRIBUTE_SPARSE_FILE = &H200
    Private Const FILE_ATTRIBUTE_REPARSE_POINT = &H400
    Private Const FILE_ATTRIBUTE_COMPRESSED = &H800
    Private Const FILE_ATTRIBUTE_OFFLINE = &H1000
    Private Const FILE_ATTRIBUTE_NOT_CONTENT_INDEXED = &H2000

    Private Const DRIVE_UNKNOWN As Short = 0
    Private Const DRIVE_NO_ROOT_DIR As Short = 1
    Private Const DRIVE_REMOVABLE As Short = 2
    Private Const DRIVE_FIXED As Short = 3
    Private Const DRIVE_REMOTE As Short = 4
    Private Const DRIVE_CDROM As Short = 5
    Private Const DRIVE_RAMDISK As Short = 6

    Private Declare Function GetFileAttributes Lib "kernel32" Alias "GetFileAttributesA" (ByVal lpFileName As String) As Integer
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal lpRootPathName As String) As Integer
    Private Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer
    Private Declare Function GetTempFileName Lib "kernel32" Alias "GetTempFileNameA" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Integer, ByVal lpTempFileName As String) As Integer
    Private Declare Function GetDiskFreeSpace Lib "kernel32" Alias "GetDiskFreeSpaceA" (ByVal lpRootPathName As String, ByRef lpSectorsPerCluster As Integer, ByRef lpBytesPerSector As Integer, ByRef lpNumberOfFreeClusters As Integer, ByRef lpTotalNumberOfClusters As Integer) As Integer
    Private Declare Function GetDiskFreeSpaceEx Lib "kernel32" Alias "GetDiskFreeSpaceExA" (ByVal lpDirectoryName As String, ByRef lpFreeBytesAvailable As Decimal, ByRef lpTotalNumberOfBytes As Decimal, ByRef lpTotalNumberOfFreeBytes As Decimal) As Integer
#End Region

#Region " General Functions "

    Friend Enum DriveTypeEnum
        dtUnknownType
        dtRemovable
        dtFixed
        dtRemote
        dtCDRom
        dtRamDisk
    End Enum

    ''' <summary>
    ''' Returns the folder with its trailing backslash: "C:\dir\a.txt" gives "C:\dir\". A bare
    ''' "\\server", or any name with a colon but no backslash, is treated as a root and gets a
    ''' backslash appended. A name with neither returns Nothing.
    ''' </summary>
    Public Function GetFolderPart(ByRef FileName As String) As String
        Dim lngBarraInvPos As Integer
        Dim blnIsRoot As Boolean

        lngBarraInvPos = InStrRev(FileName, mcBarraInv)
        If lngBarraInvPos > 0 Then
            ' Sample string: \\ComputerName\ShareName\FileName.ext
            If lngBarraInvPos = 2 AndAlso Left(FileName, 2) = mcBarraBarra Then
                ' BarraInv appears in position 2, and first 2 chr's are\\.
                ' This would happen because FileName = \\servername
                blnIsRoot = True
            End If

            If blnIsRoot = False Then
                ' For normal path, just return string up to BarraInv character
                ' or everything except "servername" for network.
                GetFolderPart = Left(FileName, lngBarraInvPos)
            End If
        Else
            ' BarraInv not found.
            If InStr(1, FileName, mcDoisPontos) > 0 Then
                ' Indicates that the user typed in a drive letter only: "C:"
                blnIsRoot = True
            End If
        End If

        If blnIsRoot Then
            ' Because user wanted the root of a drive or network path,
            ' return the full path with an ending BarraInv.
            GetFolderPart = FileName & mcBarraInv
        End If
    End Function

    ' Sample string: C:\WINNT\SYSTEM\win.ini
    Public Function GetFilePart(ByRef FileName As String) As String
        Dim lngBarraInvPos As Integer          ' Last # in BarraInv.		

        lngBarraInvPos = InStrRev(FileName, mcBarraInv)
        ' "\\server" and names with a colon but no backslash return Nothing; a trailing backslash
        ' gives an empty string.
        If lngBarraInvPos > 0 Then
            ' Return all characters to the right of this BarraInv.
            If lngBarraInvPos <> 2 OrElse Left(FileName, 2) <> mcBarraBarra Then
                ' If first 2 chr's aren't \\, it's not "\\ComputerName", therefore
                ' a filename.
                ' If the second occurance of BarraInv is in pos 2, the path must be
                ' \\ServerName, which has no FilePart.
                GetFilePart = Mid(FileName, lngBarraInvPos + 1)
            End If
        ElseIf InStr(1, FileName, mcDoisPontos) = 0 Then
            ' This is the filename part only because there are no BarraInvs.
            GetFilePart = FileName
        End If
    End Function

    Public Function NormalizarPath(ByVal path As String) As String
        ' An empty path becomes "\".
        If Right(path, 1) = mcBarraInv Then
            Return path
        Else
            Return (path & mcBarraInv)
        End If
    End Function

    Public Function ArquivoExiste(ByRef NomeArquivo As String) As Boolean
        Dim lngFileAttr As Integer

        If Len(NomeArquivo) Then
            lngFileAttr = GetFileAttributes(NomeArquivo)

            ' GetFileAttributes returns -1 on failure, which has every bit set, so it must be
            ' ruled out before the directory bit is tested. Empty names return False without
            ' calling the API.
            If lngFileAttr <> FAILED AndAlso (lngFileAttr And FILE_ATTRIBUTE_DIRECTORY) <= 0 Then
                ArquivoExiste = True
            End If
        End If
    End Function

    Public Function ExcluirArquivo(ByRef NomeArquivo As String) As Boolean

        If ArquivoExiste(NomeArquivo) Then
            ' Clears read-only and other attributes so Kill can remove the file. The result is
            ' True also when there was no file; errors from Kill propagate.
            SetAttr(NomeArquivo, vbNormal)
            Kill(NomeArquivo)
        End If

        ExcluirArquivo = True
    End Function

    Public Function PastaExiste(ByRef NomePasta As String) As Boolean
        Dim lngFileAttr As Integer

        If Len(NomePasta) Then
            lngFileAttr = GetFileAttributes(NomePasta)

            If lngFileAttr <> FAILED AndAlso (lngFileAttr And FILE_ATTRIBUTE_DIRECTORY) > 0 Then
                PastaExiste = True
            End If
        End If
    End Function


    Public Function VerificarPasta(ByRef NomePasta As String) As Boolean

        ' False only when the folder is still missing after MkDir; MkDir errors propagate.
        If Not PastaExiste(NomePasta) Then
            MkDir(NomePasta)
            If Not PastaExiste(NomePasta) Then Return False
        End If
        Return True
    End Function
    ' Path sample: \\ComputerName\ShareName\Folder\File.ext
    Public Function GetDriveName(ByRef Path As String) As String
        Dim i As Integer
        Dim intAsc As Short
        Dim lngCompNameEnd As Integer

        If Len(Path) < 2 Then
            ' Error - Path should specify an absolute path.
        Else
            ' Returns "X:" for drive paths and "\\server\share" for network paths. "\\server",
            ' "\\server\", an empty share name and paths shorter than two characters return
            ' Nothing.
            If Mid$(Path, 2, 1) = mcDoisPontos Then
                ' This should be a drive letter.
                intAsc = Asc(UCase(Left$(Path, 1)))

                ' Make sure the that string starts with "<A-Z>:"
                If intAsc >= 65 And intAsc <= 90 Then
                    GetDriveName = Left$(Path, 2)
                End If
            ElseIf Left$(Path, 2) = mcBarraBarra Then
                ' This should be a network path.
                lngCompNameEnd = InStr(3, Path, mcBarraInv)

                If lngCompNameEnd <> 0 Then
                    ' If this is false, this is all there is to the path, so
                    ' there's no DriveName specified.
                    If lngCompNameEnd <> Len(Path) Then
                        i = InStr(lngCompNameEnd + 1, Path, mcBarraInv)

                        If i = 0 Then
                            GetDriveName = Path
                        Else
                            If i - lngCompNameEnd > 1 Then
                                GetDriveName = Left$(Path, i - 1)
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function

    Public Function IsDriveReady(ByRef Path As String) As Boolean
        Dim lngFileAttr As Integer
        Dim strTemp As String

        strTemp = GetDriveName(Path)

        ' An unparseable path returns False without calling the API; any readable attribute set
        ' counts as ready.
        If Len(strTemp) Then
            lngFileAttr = GetFileAttributes(strTemp)

            If lngFileAttr <> FAILED Then
                IsDriveReady = True
            End If
        End If
    End Function

    Friend Function DriveType(ByRef Path As String) As DriveTypeEnum
        Dim lngRtn As Integer
        Dim strTemp As String

        strTemp = GetDriveName(Path)

        If Len(strTemp) = 0 Then
            DriveType = DriveTypeEnum.dtUnknownType
        Else
            ' GetDriveType needs the root with a trailing backslash. The enum values differ from
            ' the API codes, so each one is mapped; DRIVE_NO_ROOT_DIR and unknown codes give
            ' dtUnknownType.
            strTemp = strTemp & mcBarraInv

            lngRtn = GetDriveType(strTemp)
            Select Case lngRtn
                Case DRIVE_REMOVABLE
                    DriveType = DriveTypeEnum.dtRemovable
                Case DRIVE_FIXED
                    DriveType = DriveTypeEnum.dtFixed
                Case DRIVE_REMOTE
                    DriveType = DriveTypeEnum.dtRemote
                Case DRIVE_CDROM
                    DriveType = DriveTypeEnum.dtCDRom
                Case DRIVE_RAMDISK
                    DriveType = DriveTypeEnum.dtRamDisk
                Case Else
                    DriveType = DriveTypeEnum.dtUnknownType
            End Select
        End If
    End Function
    ' Returns the %TEMP% windows path.
    Public Function GetTempFolder() As String
        Dim strTemp As String
        Dim lngRtn As Integer, lngBufferLen As Integer

        lngBufferLen = MAX_PATH * 2
        strTemp = Space(lngBufferLen)

        lngRtn = GetTempPath(lngBufferLen, strTemp)

        ' GetTempPath returns the length without the terminating null, or the size it needs when
        ' the buffer is too small, so a result above the buffer length means failure and the
        ' function returns Nothing.
        If lngRtn > 0 And lngRtn <= lngBufferLen Then
            strTemp = Left(strTemp, lngRtn)
            GetTempFolder = NormalizarPath(strTemp)
        End If
    End Function

    Public Function CriarNomeArquivoTemp(Optional ByRef Prefixo As String = "QRH") As String
        Dim strTempPath As String, strPath As String
        Dim lngRtn As Integer, lngBuflen As Integer

        lngBuflen = MAX_PATH * 2
        strTempPath = GetTempFolder()

        If Len(strTempPath) Then
            strPath = Space(lngBuflen)

            ' With wUnique 0 the API creates an empty file to reserve the name and uses at most
            ' three characters of Prefixo. That file is deleted below, so only the name is
            ' returned.
            lngRtn = GetTempFileName(strTempPath, Prefixo, 0, strPath)
            If lngRtn Then
                ' Table out unused buffer
                lngRtn = InStr(1, strPath, Chr(0))
                If lngRtn > 0 Then
                    strPath = Left(strPath, lngRtn - 1)
                End If

                ExcluirArquivo(strPath)
                CriarNomeArquivoTemp = strPath
            End If
        End If
    End Function

    Public Function GetFreeSpace(ByVal DirName As String) As Long
        Dim lngRtn As Integer
        Dim lngSectorsPerCluster As Integer
        Dim lngBytesPerSector As Integer
        Dim lngNumberOfFreeClusters As Integer
        Dim lngTotalNumberOfClusters As Integer

        ' The API needs the root with a trailing backslash, as GetDriveType does.
        DirName = GetDriveName(DirName) & mcBarraInv
        lngRtn = GetDiskFreeSpace(DirName, lngSectorsPerCluster, lngBytesPerSector, lngNumberOfFreeClusters, lngTotalNumberOfClusters)

        ' The product is Long arithmetic, so free space above 2 GB is returned whole. Returns 0
        ' when the call fails.
        If lngRtn Then
            ' A return of "0" indicates that the call failed.
            GetFreeSpace = CLng(lngNumberOfFreeClusters) * lngSectorsPerCluster * lngBytesPerSector
        End If
    End Function

    Public Function MakeDirPath(ByVal DirName As String) As Boolean
        Dim lngNextBarraInvPos As Integer
        Dim lngBarraInvPos As Integer
        Dim strDirLevel As String

        DirName = NormalizarPath(DirName)

        ' "C:\a\b" is walked as "C:", "C:\a" and "C:\a\b"; levels ending in a colon are drive
        ' roots and are skipped; "\\server\share\a" starts at its share root, "\\server\share". The
        ' loop stops at the trailing backslash that NormalizarPath guarantees. Always returns True;
        ' MkDir errors propagate.
        If Left(DirName, 2) = mcBarraBarra Then lngBarraInvPos = Len(GetDriveName(DirName))
        Do
            lngNextBarraInvPos = InStr(lngBarraInvPos + 1, DirName, mcBarraInv)
            strDirLevel = Left(DirName, lngNextBarraInvPos - 1)

            If (Right(strDirLevel, 1) <> mcDoisPontos) And Not PastaExiste(strDirLevel) Then
                MkDir(strDirLevel)
            End If

            lngBarraInvPos = lngNextBarraInvPos
        Loop Until lngBarraInvPos >= Len(DirName)

        MakeDirPath = True
    End Function
    ''' <summary>
    ''' Builds the next free name of the form "name (n).ext" in the same folder; no file is created
    ''' here.
    ''' </summary>
    Public Function CriarNomeArquivoCopia(ByRef nomeArquivo As String, Optional renomearArquivoOriginal As Boolean = False) As String
        Dim last, num As Integer

        Dim dir As String = System.IO.Path.GetDirectoryName(nomeArquivo)
        ' Braces in the name are doubled, since name is used as a format string below.
        Dim extension As String = System.IO.Path.GetExtension(nomeArquivo).Replace("{", "{{").Replace("}", "}}")
        Dim name As String = System.IO.Path.GetFileNameWithoutExtension(nomeArquivo).Replace("{", "{{").Replace("}", "}}")
        Dim baseName As String
        name = name & " ({0})" & extension
        Dim padraoCopias As String = String.Format(name, "*")
        Dim arquivos As String() = System.IO.Directory.GetFiles(dir, padraoCopias)
        ' With no numbered copies, a missing original is returned as is. Otherwise numbering
        ' starts at 1, or at 2 once the original has been renamed to "name (1).ext".
        If arquivos.Length = 0 Then
            If (Not System.IO.File.Exists(nomeArquivo)) Then
                Return nomeArquivo
            End If
            num = 1
            If (renomearArquivoOriginal) Then
                baseName = String.Format(name, num.ToString())
                Dim newFileName As String = System.IO.Path.Combine(dir, baseName)
                System.IO.File.Move(nomeArquivo, newFileName)
                num = num + 1
            End If
        Else
            ' Logical order puts "a (10).txt" after "a (9).txt"; ordinal order would pick "(9)" as
            ' last and give 10, which already exists.
            Array.Sort(arquivos, New LogicalComparer())
            Dim nome As String = System.IO.Path.GetFileNameWithoutExtension(arquivos.Last())
            last = nome.LastIndexOf("("c)
            ' Val reads the digits after the last "(" and stops at ")", so "a (10)" gives 11.
            num = CInt(Val(nome.Substring(last + 1)) + 1)
        End If
        baseName = String.Format(name, num.ToString())

        Return System.IO.Path.Combine(dir, baseName)

    End Function

#End Region


End Module

    Friend Class LogicalComparer
        Implements IComparer(Of String)

        ''' <summary>
        ''' StrCmpLogicalW compares runs of digits by numeric value and ignores case.
        ''' </summary>
        <Runtime.InteropServices.DllImport("shlwapi.dll", CharSet:=Runtime.InteropServices.CharSet.Unicode)>
        Shared Function StrCmpLogicalW(s1 As String, s2 As String) As Integer
        End Function
        Public Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
            Return StrCmpLogicalW(x, y)

        End Function
    End Class

End Namespace
