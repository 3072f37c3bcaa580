Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The import window's folder, settings and Explorer buttons, through the form as the program builds it.
''' </summary>
<Collection("window")>
Public Class WindowTests
    <Fact>
    Public Sub ADroppedFolderAndThePositionComeBackOnTheNextOpen()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "drop_" & Guid.NewGuid().ToString("N"))).FullName
        Directory.CreateDirectory("C:\")
        Using w As New WindowRun(clearSettings:=True)
            ' The title must end in " ver:" and a three-part version number.
            Assert.Matches(" ver:\d+\.\d+\.\d+$", w.Form.Text)
            Dim data As New DataObject(DataFormats.FileDrop, {folder})
            ' The drop handler is called directly with a file-drop payload holding only the new
            ' folder.
            w.Invoke("TxtPath_DragDrop", w.Form, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            Assert.Equal(folder, w.Ctl(Of TextBox)("TxtPath").Text)
            ' The position is changed before closing, so the saved settings carry it to the next
            ' open, which does not clear settings.
            w.Form.Location = New Point(123, 145)
        End Using
        Using w As New WindowRun
            Assert.Equal(folder, w.Ctl(Of TextBox)("TxtPath").Text)
            Assert.Equal(New Point(123, 145), w.Form.Location)
        End Using
    End Sub

    <Fact>
    Public Sub SavedSqlServerSettingsComeBackWithThePasswordProtected()
        Using w As New WindowRun(clearSettings:=True)
            w.Ctl(Of CheckBox)("ChkSQLServer").Checked = True
            w.Ctl(Of TextBox)("TxtIP").Text = "127.0.0.1"
            w.Ctl(Of TextBox)("TxtUser").Text = "sa"
            w.Ctl(Of TextBox)("TxtPassword").Text = "pässwörd"
            ' Passing 1 makes the routine save rather than load.
            w.Invoke("GetSaveFormSettingSQLServer", WindowRun.GetSave(1))
        End Using
        Dim saved = File.ReadAllText(Path.Combine(WindowRun.SettingPath, "lorlaLio_frmFileListCSVimportSQLServer.ini"))
        ' The password is stored as a long base64-style string and never as plain base64 of its
        ' UTF-8 bytes.
        Assert.Matches("PASSWORD:[A-Za-z0-9+/=]{40,}", saved)
        Assert.DoesNotContain("PASSWORD:" & Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("pässwörd")), saved)
        Using w As New WindowRun
            Assert.True(w.Ctl(Of Panel)("PanSQLServer").Enabled)
            ' The database box was never typed, so its expected value is what the window fills in
            ' itself.
            Assert.Equal({"127.0.0.1", "repFileListCSV", "sa", "pässwörd"},
                         {"TxtIP", "TxtDataBase", "TxtUser", "TxtPassword"}.Select(Function(n) w.Ctl(Of TextBox)(n).Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub TheFolderLogAndMdbButtonsHandTheirPathsToExplorer()
        Dim bin = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "explorer_" & Guid.NewGuid().ToString("N"))).FullName
        Dim opened = Path.Combine(bin, "opened.txt")
        ' This shell script is named explorer.exe and put first on PATH, so each path handed to it
        ' is appended as a line of opened.txt.
        File.WriteAllText(Path.Combine(bin, "explorer.exe"), "#!/bin/sh" & vbLf & "echo ""$*"" >> '" & opened & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "explorer.exe")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
        Dim logPath = Path.Combine(WindowRun.AppPath, "log")
        ' The log folder is removed so the check below shows that the log button creates it.
        If Directory.Exists(logPath) Then Directory.Delete(logPath, True)

        Using w As New WindowRun
            w.Ctl(Of TextBox)("TxtPath").Text = bin
            For Each name In {"CmdOpen", "cmdLog", "CmdOpenMDB"}
                w.Ctl(Of Button)(name).PerformClick()
            Next
        End Using
        ' The launched processes run on their own, so the test polls for up to ten seconds until
        ' three lines arrive.
        Dim deadline = Now.AddSeconds(10)
        Do While (Not File.Exists(opened) OrElse File.ReadAllLines(opened).Length < 3) AndAlso Now < deadline
            Threading.Thread.Sleep(100)
        Loop
        Assert.True(Directory.Exists(logPath))
        ' Both sides are sorted because the three launches can finish in any order.
        Assert.Equal({bin, logPath, Path.Combine(WindowRun.AppPath, "repFileListCSV.mdb")}.OrderBy(Function(p) p), File.ReadAllLines(opened).OrderBy(Function(p) p))
    End Sub
End Class
