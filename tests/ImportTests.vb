Imports System.Windows.Forms
Imports Microsoft.Data.Sqlite

''' <summary>
''' The start button's import into repFileListCSV.mdb (a SQLite file made from the shipped schema
''' on this machine), reached through the form below the start button's message boxes.
''' </summary>
<Collection("window")>
Public Class ImportTests
    Private Shared ReadOnly MdbFile As String = Path.Combine(WindowRun.AppPath, "repFileListCSV.mdb")
    Private ReadOnly mFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "lists_" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        SqliteConnection.ClearAllPools()
        File.Delete(MdbFile)
        Query(File.ReadAllText(Path.Combine(WindowRun.AppPath, "repFileListCSV.sql")))
        ' A detail list (13 columns) and a /TOPCOUNT list (6 columns), as the console program writes them.
        WriteList("PC01_filelist.csv",
            "コンピュータ名", "PC01" & vbTab & "C" & vbTab & "C:\Data\a.txt" & vbTab & "a.txt" & vbTab & "C:\Data" & vbTab & "C:\Data" & vbTab & "txt" & vbTab & "10" & vbTab & "2024/01/02 03:04:05" & vbTab & "2024/02/03 04:05:06" & vbTab & "2024/01/01 00:00:00" & vbTab & "Archive:32" & vbTab & "False",
            "PC01" & vbTab & "C" & vbTab & "C:\Data\b.zzz" & vbTab & "b.zzz" & vbTab & "C:\Data" & vbTab & "C:\Data" & vbTab & "zzz" & vbTab & "20" & vbTab & "2024/01/02 03:04:05" & vbTab & "2024/01/02 03:04:05" & vbTab & "2024/01/02 03:04:05" & vbTab & "Archive:32" & vbTab & "True")
        WriteList("PC01_top_filelist.csv",
            "調査日", "2024/05/06" & vbTab & "PC01" & vbTab & "C:\Data" & vbTab & "2" & vbTab & "2024/05/06 07:08:09" & vbTab & "1")
    End Sub

    Private Sub WriteList(name As String, ParamArray lines() As String)
        File.WriteAllLines(Path.Combine(mFolder, name), lines, ConsoleRun.SJIS)
    End Sub

    Private Shared Function Query(sql As String) As String()
        Using cn As New SqliteConnection("Data Source=" & MdbFile), cmd = cn.CreateCommand()
            cn.Open()
            cmd.CommandText = sql
            Dim rows As New List(Of String)
            Using rd = cmd.ExecuteReader()
                Do
                    While rd.Read()
                        rows.Add(String.Join("|", Enumerable.Range(0, rd.FieldCount).Select(Function(i) rd(i).ToString())))
                    End While
                Loop While rd.NextResult()
            End Using
            Return rows.ToArray()
        End Using
    End Function

    Private Sub Import(deleteImported As Boolean)
        Using w As New WindowRun(clearSettings:=True)
            w.Ctl(Of CheckBox)("ChkDeleteImport").Checked = deleteImported
            w.Invoke("ImportFileListCSVToMDB", mFolder)
        End Using
    End Sub

    <Fact>
    Public Sub ImportsEveryListOfTheFolder()
        Import(True)

        Assert.Equal({"PC01|C|C:\Data\a.txt|a.txt|txt|10|2024/02/03|2024|PC01_filelist.csv", "PC01|C|C:\Data\b.zzz|b.zzz|zzz|20|2024/01/02|2024|PC01_filelist.csv"},
                     Query("SELECT コンピュータ名, ドライブ名, ファイルフル, ファイル名, 拡張子, ファイルサイズ, ファイル日付最新, ファイル日付最新年, 取込ファイル名 FROM T_FILELIST ORDER BY ファイル名"))
        Assert.Equal({"2024/05/06|PC01|C|C:\Data|2|0|1|2024/05/06 07:08:09"}, Query("SELECT * FROM T_FOLDER"))
        Assert.Equal({"PC01_filelist.csv|4", "PC01_top_filelist.csv|3"},
                     Query("SELECT 取込ファイル名, ファイル数 FROM LOG_FILELIST").Select(Function(r) Path.GetFileName(r)).OrderBy(Function(r) r).ToArray())
        Assert.Equal({"txt|テキスト", "zzz|"}, Query("SELECT 拡張子, 分類名 FROM M_EXTEND ORDER BY 拡張子"))
        Assert.Equal(2, Directory.GetFiles(Path.Combine(WindowRun.AppPath, "log"), "PC01_*.log").Length)
    End Sub

    <Fact>
    Public Sub ASecondImportSkipsAnImportedListOrReplacesItsRows()
        Import(True)
        Import(False)
        Assert.Equal(3, Query("SELECT AUTO_ID FROM LOG_FILELIST").Length)
        Assert.Equal(2, Query("SELECT * FROM T_FILELIST").Length)

        Import(True)
        Assert.Equal(5, Query("SELECT AUTO_ID FROM LOG_FILELIST").Length)
        Assert.Equal(2, Query("SELECT * FROM T_FILELIST").Length)
        Assert.Equal(1, Query("SELECT * FROM T_FOLDER").Length)
    End Sub

    <Fact>
    Public Sub WithNoMdbTheConnectionFailsWithItsMessage()
        SqliteConnection.ClearAllPools()
        File.Delete(MdbFile)
        Using w As New WindowRun
            Dim args As Object() = {""}
            Assert.Equal(-1, CInt(GetType(lorlaLio.frmFileListCSVimport).GetMethod("MDBConnect", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w.Form, args)))
            Assert.StartsWith("データベースに接続できませんでした.", CStr(args(0)))
        End Using
    End Sub
End Class
