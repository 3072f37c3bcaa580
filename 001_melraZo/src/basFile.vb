Option Strict Off
Option Explicit On

''' <summary>
''' File, folder and path helpers shared by the console lister and the import window.
''' </summary>
Module basFile
    ''' <summary>
    ''' One file's details, as a listing row needs them. Extend is lower case without the dot.
    ''' </summary>
    Public Structure pinfFile
        Public FullName As String
        Public Name As String
        Public Folder As String
        Public FolderTop As String
        Public Extend As String
        Public Size As Long
        Public DateCreate As Date
        Public DateWrite As Date
        Public DateAccess As Date
        Public Attributes As System.IO.FileAttributes
        Public IsReadOnly As Boolean
    End Structure

    ''' <summary>
    ''' The folder the program's exe stands in.
    ''' </summary>
    Public Function pGetAppPath() As String
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    Public Function pAdd_PathFileNet(ByVal strPath As String, ByVal strFile As String) As String
        Return System.IO.Path.Combine(strPath, strFile)
    End Function

    Public Function pAdd_PathFile(ByVal strPath As String, ByVal strFile As String) As String
        Return pAdd_PathFileNet(strPath, strFile)
    End Function

    Public Function pChk_File(ByVal strFile As String) As eRetCode
        Return If(System.IO.File.Exists(strFile), eRetCode.ok, eRetCode.failed)
    End Function

    Public Function pChk_Folder(ByVal strFolder As String) As eRetCode
        Return If(System.IO.Directory.Exists(strFolder), eRetCode.ok, eRetCode.failed)
    End Function

    Public Function pCreateFolder(ByVal strFolder As String) As eRetCode
        Try
            System.IO.Directory.CreateDirectory(strFolder)
            Return eRetCode.ok
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function

    ''' <summary>
    ''' Deletes the file; a name holding * or ? deletes every match in its folder. The error text
    ''' of a failed delete goes to rMsg.
    ''' </summary>
    Public Function pFileDelete(ByVal strFile As String, Optional ByRef rMsg As String = "") As eRetCode
        Dim wkName As String = pGetFilePathName2FileNameNet(strFile)
        Dim wkFiles() As String = {strFile}
        Try
            If wkName.IndexOfAny({"*"c, "?"c}) > -1 Then
                wkFiles = System.IO.Directory.GetFiles(pGetFilePathName2PathNameNet(strFile), wkName)
            End If
            For Each wkFile As String In wkFiles
                System.IO.File.Delete(wkFile)
            Next
            Return eRetCode.ok
        Catch ex As Exception
            rMsg = ex.Message
            Return eRetCode.failed
        End Try
    End Function

    ''' <summary>
    ''' The text after the last "\"; a name without one comes back whole.
    ''' </summary>
    Public Function pGetFilePathName2FileName(ByVal strPath As String) As String
        Return Mid(strPath, InStrRev(strPath, "\") + 1)
    End Function

    Public Function pGetFilePathName2FileNameNet(ByVal strPath As String) As String
        Return System.IO.Path.GetFileName(strPath)
    End Function

    Public Function pGetFilePathName2PathNameNet(ByVal strPath As String) As String
        Return System.IO.Path.GetDirectoryName(strPath)
    End Function

    ''' <summary>
    ''' The extension without its dot, "" when there is none.
    ''' </summary>
    Public Function pGetFileName2ExtendNameNet(ByVal strPath As String) As String
        Return System.IO.Path.GetExtension(strPath).TrimStart("."c)
    End Function

    ''' <summary>
    ''' The fixed drives as "C:\"-style names. A drive whose type DriveInfo cannot tell is kept.
    ''' </summary>
    Public Function pGetHDDDriveList() As String()
        Dim wkList As New List(Of String)
        For Each wkLetter As Char In "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            Dim wkDrive As String = wkLetter & ":\"
            If System.IO.Directory.Exists(wkDrive) = False Then Continue For
            Try
                If New System.IO.DriveInfo(wkDrive).DriveType <> System.IO.DriveType.Fixed Then Continue For
            Catch ex As Exception
            End Try
            wkList.Add(wkDrive)
        Next
        Return wkList.ToArray
    End Function

    ''' <summary>
    ''' The details of one file. FolderTop is the root plus the first folder, for example
    ''' "C:\Data\sub\a.txt" gives "C:\Data", and a file in the root gives "C:\"; it and Folder are
    ''' filled only with bolFolderTop. bolVersion is taken for the callers' form and unused.
    ''' </summary>
    Public Function pGetFileInfo(ByVal strFile As String, ByVal bolVersion As Boolean, _
        Optional ByVal bolFolderTop As Boolean = False) As pinfFile

        Return pGetFileInfo(New System.IO.FileInfo(strFile), bolFolderTop)
    End Function

    ''' <summary>
    ''' The details of a file whose FileInfo is already at hand, such as one a folder enumeration
    ''' gave, so it is not looked up again.
    ''' </summary>
    Public Function pGetFileInfo(ByVal objF As System.IO.FileInfo, ByVal bolFolderTop As Boolean) As pinfFile
        Dim infF As New pinfFile
        Dim wkRoot As String = ""
        Dim wkBelow As String = ""

        infF.FullName = objF.FullName
        infF.Size = objF.Length
        infF.Name = objF.Name
        infF.DateAccess = objF.LastAccessTime
        infF.DateCreate = objF.CreationTime
        infF.DateWrite = objF.LastWriteTime
        infF.IsReadOnly = objF.IsReadOnly
        infF.Attributes = objF.Attributes
        infF.Extend = LCase(objF.Extension).TrimStart("."c)

        If bolFolderTop = True Then
            infF.Folder = pGetFilePathName2PathNameNet(infF.FullName)
            wkRoot = System.IO.Path.GetPathRoot(infF.FullName)
            wkBelow = infF.FullName.Replace(wkRoot, "")
            If wkBelow.IndexOf("\") = -1 Then
                infF.FolderTop = wkRoot
            Else
                infF.FolderTop = wkRoot & wkBelow.Substring(0, wkBelow.IndexOf("\"))
            End If
        End If

        Return infF
    End Function
End Module
