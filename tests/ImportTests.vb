Imports System.Windows.Forms
Imports Microsoft.Data.Sqlite

''' <summary>
''' The start button's import into repFileListCSV.mdb (a SQLite file made from the shipped schema
''' on this machine), reached through the form below the start button's message boxes.
''' </summary>
<Collection("window")>
Public Class ImportTests
    ''' <summary>
    ''' Every test in the "window" collection shares this one file beside the program, and xUnit
    ''' runs tests of one collection one at a time, so no two tests rebuild or read it at once.
    ''' </summary>
    Private Shared ReadOnly MdbFile As String = Path.Combine(WindowRun.AppPath, "repFileListCSV.mdb")
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own empty folder of lists
    ''' under the temp path.
    ''' </summary>
    Private ReadOnly mFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "lists_" & Guid.NewGuid().ToString("N"))).FullName

    ''' <summary>
    ''' Runs before each test and rebuilds the database from the schema script, so every test starts
    ''' from empty tables holding only what the script inserts.
    ''' </summary>
    Public Sub New()
        ' Pooled connections are closed first, so no pooled connection keeps the old file open or
        ' is reused after the file is deleted.
        SqliteConnection.ClearAllPools()
        File.Delete(MdbFile)
        ' Opening the SQLite connection creates the missing file; the script then runs as one
        ' batch and returns no rows.
        Query(File.ReadAllText(Path.Combine(WindowRun.AppPath, "repFileListCSV.sql")))
        ' A detail list (13 columns) and a /TOPCOUNT list (6 columns), as the console program writes them.
        WriteList("PC01_filelist.csv",
            "コンピュータ名", "PC01" & vbTab & "C" & vbTab & "C:\Data\a.txt" & vbTab & "a.txt" & vbTab & "C:\Data" & vbTab & "C:\Data" & vbTab & "txt" & vbTab & "10" & vbTab & "2024/01/02 03:04:05" & vbTab & "2024/02/03 04:05:06" & vbTab & "2024/01/01 00:00:00" & vbTab & "Archive:32" & vbTab & "False",
            "PC01" & vbTab & "C" & vbTab & "C:\Data\b.zzz" & vbTab & "b.zzz" & vbTab & "C:\Data" & vbTab & "C:\Data" & vbTab & "zzz" & vbTab & "20" & vbTab & "2024/01/02 03:04:05" & vbTab & "2024/01/02 03:04:05" & vbTab & "2024/01/02 03:04:05" & vbTab & "Archive:32" & vbTab & "True")
        ' The top list is a header line and one data row.
        WriteList("PC01_top_filelist.csv",
            "調査日", "2024/05/06" & vbTab & "PC01" & vbTab & "C:\Data" & vbTab & "2" & vbTab & "2024/05/06 07:08:09" & vbTab & "1")
    End Sub

    ''' <summary>
    ''' Lines are written in order, header first, in the same encoding the console program uses.
    ''' </summary>
    Private Sub WriteList(name As String, ParamArray lines() As String)
        File.WriteAllLines(Path.Combine(mFolder, name), lines, ConsoleRun.SJIS)
    End Sub

    ''' <summary>Rows of the .mdb, or with server of the MariaDB that stands in for SQL Server.</summary>
    Private Shared Function Query(sql As String, Optional server As Boolean = False) As String()
        ' Both connection types share DbConnection, so the reader loop below serves the local file
        ' and the server alike.
        Using cn As Data.Common.DbConnection = If(server, New MySqlConnector.MySqlConnection(ServerLogin("filelist")), New SqliteConnection("Data Source=" & MdbFile)), cmd = cn.CreateCommand()
            cn.Open()
            cmd.CommandText = sql
            Dim rows As New List(Of String)
            Using rd = cmd.ExecuteReader()
                ' NextResult carries the loop through every statement of a batch, so a query of
                ' three SELECTs returns the rows of all three. Each row is its fields joined by
                ' "|", and a null field becomes an empty string, as in "zzz|".
                Do
                    While rd.Read()
                        rows.Add(String.Join("|", Enumerable.Range(0, rd.FieldCount).Select(Function(i) rd(i).ToString())))
                    End While
                Loop While rd.NextResult()
            End Using
            Return rows.ToArray()
        End Using
    End Function

    Private Shared Function ServerLogin(password As String) As String
        Return "Server=127.0.0.1;Database=repFileListCSV;User ID=filelist;Password=" & password
    End Function

    ''' <summary>Ticks the SQL Server box and types the panel's login.</summary>
    Private Shared Sub TypeServerLogin(w As WindowRun, password As String)
        w.Ctl(Of CheckBox)("ChkSQLServer").Checked = True
        For Each wkText In {"TxtIP|127.0.0.1", "TxtDataBase|repFileListCSV", "TxtUser|filelist", "TxtPassword|" & password}
            w.Ctl(Of TextBox)(wkText.Split("|"c)(0)).Text = wkText.Split("|"c)(1)
        Next
    End Sub

    ''' <summary>
    ''' Calls the private import routine directly with the test folder, so the start button's
    ''' message boxes never appear; the window opens with cleared settings and closes after the
    ''' call.
    ''' </summary>
    Private Sub Import(deleteImported As Boolean, Optional server As Boolean = False)
        Using w As New WindowRun(clearSettings:=True)
            If server Then TypeServerLogin(w, "filelist")
            w.Ctl(Of CheckBox)("ChkDeleteImport").Checked = deleteImported
            w.Invoke("ImportFileListCSVToMDB", mFolder)
        End Using
    End Sub

    <Fact>
    Public Sub ImportsEveryListOfTheFolder()
        Dim logPath = Path.Combine(WindowRun.AppPath, "log")
        ' Old logs are removed so that the count of log files below reflects this import only.
        If Directory.Exists(logPath) Then Directory.Delete(logPath, True)
        Import(True)

        ' The latest-date column holds the date part of the newest of the three timestamps. For
        ' a.txt, 2024/02/03 beats 2024/01/02 and 2024/01/01; for b.zzz, all three are 2024/01/02.
        Assert.Equal({"PC01|C|C:\Data\a.txt|a.txt|txt|10|2024/02/03|2024|PC01_filelist.csv", "PC01|C|C:\Data\b.zzz|b.zzz|zzz|20|2024/01/02|2024|PC01_filelist.csv"},
                     Query("SELECT コンピュータ名, ドライブ名, ファイルフル, ファイル名, 拡張子, ファイルサイズ, ファイル日付最新, ファイル日付最新年, 取込ファイル名 FROM T_FILELIST ORDER BY ファイル名"))
        ' The drive letter C is expected even though the top list's line has no drive column.
        Assert.Equal({"2024/05/06|PC01|C|C:\Data|2|0|1|2024/05/06 07:08:09"}, Query("SELECT * FROM T_FOLDER"))
        ' The stored file names carry a folder and come back in no fixed order, so only the bare
        ' names are compared after sorting.
        Assert.Equal({"PC01_filelist.csv|4", "PC01_top_filelist.csv|3"},
                     Query("SELECT 取込ファイル名, ファイル数 FROM LOG_FILELIST").Select(Function(r) Path.GetFileName(r)).OrderBy(Function(r) r).ToArray())
        ' An extension with no category, zzz here, is added with an empty category name.
        Assert.Equal({"txt|テキスト", "zzz|"}, Query("SELECT 拡張子, 分類名 FROM M_EXTEND ORDER BY 拡張子"))
        ' One log file is expected for each imported list.
        Assert.Equal(2, Directory.GetFiles(logPath, "PC01_*.log").Length)
    End Sub

    <Fact>
    Public Sub ASecondImportSkipsAnImportedListOrReplacesItsRows()
        Import(True)
        ' With the delete box cleared, the second import adds one log row. Neither import adds
        ' file rows, so the rows are never duplicated.
        Import(False)
        Assert.Equal(3, Query("SELECT AUTO_ID FROM LOG_FILELIST").Length)
        Assert.Equal(2, Query("SELECT * FROM T_FILELIST").Length)

        ' Ticking the box again logs both lists, taking the count from 3 to 5, while the file and
        ' folder tables keep their single set of rows.
        Import(True)
        Assert.Equal(5, Query("SELECT AUTO_ID FROM LOG_FILELIST").Length)
        Assert.Equal(2, Query("SELECT * FROM T_FILELIST").Length)
        Assert.Equal(1, Query("SELECT * FROM T_FOLDER").Length)
    End Sub

    <Fact>
    Public Sub AListHeldOpenByItsWriterIsImportedWhenNoLogCanBeWritten()
        Dim logPath = Path.Combine(WindowRun.AppPath, "log")
        If Directory.Exists(logPath) Then Directory.Delete(logPath, True)
        ' A plain file with the log folder's name keeps the log folder from being created.
        File.WriteAllText(logPath, "")
        Try
            ' The list stays open for writing with only read sharing, as if its writer were still
            ' running.
            Using writer = File.Open(Path.Combine(mFolder, "PC01_filelist.csv"), FileMode.Open, FileAccess.ReadWrite, FileShare.Read)
                Import(True)
            End Using
        Finally
            ' The blocking file is removed even if the import throws, so later tests can create
            ' the log folder.
            File.Delete(logPath)
        End Try
        Assert.Equal(2, Query("SELECT * FROM T_FILELIST").Length)
        Assert.Equal(1, Query("SELECT * FROM T_FOLDER").Length)
    End Sub

    <Fact>
    Public Sub StopLeavesEachListAfterItsHeader()
        Using w As New WindowRun(clearSettings:=True)
            ' The private stop flag is set before the import starts.
            GetType(lorlaLio.frmFileListCSVimport).GetField("mbolStop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(w.Form, True)
            w.Invoke("ImportFileListCSVToMDB", mFolder)
        End Using
        ' All three tables must stay empty.
        Assert.Empty(Query("SELECT * FROM T_FILELIST; SELECT * FROM T_FOLDER; SELECT * FROM LOG_FILELIST"))
    End Sub

    <Fact>
    Public Sub WithNoMdbTheConnectionFailsWithItsMessage()
        SqliteConnection.ClearAllPools()
        File.Delete(MdbFile)
        Using w As New WindowRun
            Dim args As Object() = {""}
            ' Reflection copies the ByRef message back into args, which is how the failure text is
            ' read after the call.
            Assert.Equal(-1, CInt(GetType(lorlaLio.frmFileListCSVimport).GetMethod("MDBConnect", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w.Form, args)))
            Assert.StartsWith("データベースに接続できませんでした.", CStr(args(0)))
        End Using
    End Sub

    <Fact>
    Public Sub ConnectShowsOkAndSavesTheLoginOrShowsError()
        Dim saved = Path.Combine(WindowRun.SettingPath, "lorlaLio_frmFileListCSVimportSQLServer.ini")
        ' The wrong password runs first, so the settings file can exist only after the correct
        ' login succeeds.
        For Each wkPassword In {"wrong", "filelist"}
            Using w As New WindowRun(clearSettings:=True)
                TypeServerLogin(w, wkPassword)
                w.Ctl(Of Button)("CmdConnectTest").PerformClick()
                Assert.Equal(wkPassword = "filelist", w.Ctl(Of Label)("lblConnectOK").Visible)
                Assert.Equal(wkPassword <> "filelist", w.Ctl(Of Label)("lblConnectNG").Visible)
                Assert.Equal(wkPassword = "filelist", File.Exists(saved))
            End Using
        Next
        ' The file read here is the one saved by the successful second pass.
        Assert.Contains("CONNECT_OK:True", File.ReadAllText(saved))
    End Sub

    <Fact>
    Public Sub WithTheBoxTickedTheImportGoesToTheServer()
        ' Server tables outlive a test run, so they are emptied before the import.
        Query("DELETE FROM T_FILELIST; DELETE FROM T_FOLDER; DELETE FROM LOG_FILELIST;", server:=True)
        Import(True, server:=True)

        Assert.Equal({"a.txt|10", "b.zzz|20"}, Query("SELECT ファイル名, ファイルサイズ FROM T_FILELIST ORDER BY ファイル名", server:=True))
        Assert.Equal({"2024/05/06|PC01|C:\Data|2"}, Query("SELECT 調査日, コンピュータ名, フォルダ名, ファイル数 FROM T_FOLDER", server:=True))
        Assert.Equal({"1", "2"}, Query("SELECT AUTO_ID FROM LOG_FILELIST ORDER BY AUTO_ID", server:=True))
        ' The local file's log stays empty, so a ticked box sends nothing to the local file.
        Assert.Empty(Query("SELECT * FROM LOG_FILELIST"))
    End Sub
End Class
