Imports System.IO

Module UserFileSelection
    Public Sub SetUpDirList(ByVal DirsPath As String, ByVal FileType As String)
        ' Any error in this sub, such as a missing or unreadable folder, jumps to NoDir and shows
        ' the failing path in a message box.
        On Error GoTo NoDir
        Dim objDir As New DirectoryInfo(DirsPath)
        Dim aryDirs() As DirectoryInfo = objDir.GetDirectories
        ' FileType is used as the search pattern, so the list shows only matching files.
        Dim aryFiles() As FileInfo = objDir.GetFiles(FileType)
        Dim subDir As DirectoryInfo
        Dim FoundFile As FileInfo
        With frmFahrplan
            .txtCurrentPath.Text = DirsPath
            .cmbFileType.Text = FileType
            .lstFileList.Items.Clear()
            ' Root and parent entries always come first, and folders are bracketed so they can be
            ' told apart from plain file names.
            .lstFileList.Items.Add("[\]")
            .lstFileList.Items.Add("[..]")
            For Each subDir In aryDirs
                ' Only the folder's own name, e.g. "\Storage\Timetables" gives "Timetables".
                .lstFileList.Items.Add("[" & subDir.Name & "]")
            Next
            For Each FoundFile In aryFiles
                .lstFileList.Items.Add(FoundFile.Name)
            Next
        End With
        ' Leaving here keeps the error message from showing after a successful listing.
        Exit Sub
NoDir:
        MsgBox("Error" & vbCrLf & DirsPath, MsgBoxStyle.Exclamation, "Error")

    End Sub

    Public Sub SetUpTemplateList()
        Dim objDir As New DirectoryInfo(AppPath & "\Templates\HTML\")
        Dim aryDirs() As DirectoryInfo = objDir.GetDirectories
        Dim index As Byte

        Dim TemplateDir As DirectoryInfo 'temp vars to hold the files found
        Dim TemplateFile As FileInfo
        ' Clearing the first 255 slots keeps names from an earlier call from surviving past the
        ' new entries.
        Array.Clear(TemplateNames, 0, 255)
        For Each TemplateDir In aryDirs
            ' A subfolder adds its name only when it holds a template.htm file.
            For Each TemplateFile In TemplateDir.GetFiles("template.htm")
                TemplateNames(index) = TemplateDir.Name
                index = index + 1
            Next
        Next
    End Sub
End Module
