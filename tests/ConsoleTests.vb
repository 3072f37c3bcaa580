Imports System.Text.RegularExpressions

''' <summary>
''' The console lister run as a user runs it, with each of its arguments and settings, then the rules they rest on.
''' </summary>
Public Class ConsoleTests
    ''' <summary>
    ''' File names from column 3 of every row below the header, sorted so the order in which the
    ''' program walks folders does not matter.
    ''' </summary>
    Private Shared Function Names(rows As String()()) As String()
        Return rows.Skip(1).Select(Function(c) c(3)).OrderBy(Function(n) n).ToArray()
    End Function

    ''' <summary>A count list's rows by folder name, each the given columns joined by "/".</summary>
    Private Shared Function Counts(rows As String()(), ParamArray cols() As Integer) As Dictionary(Of String, String)
        ' Keyed by the last folder of the path in column 2; ToDictionary throws on a repeated
        ' folder name, so each test gives its counted folders distinct names.
        Return rows.Skip(1).ToDictionary(Function(c) Path.GetFileName(c(2)), Function(c) String.Join("/", cols.Select(Function(i) c(i))))
    End Function

    <Fact>
    Public Sub DriveListsEveryFileOnceIntoTheNamedFile()
        Dim r As New ConsoleRun
        r.AddFile("C", "root.txt") : r.AddFile("C", "Data/a.txt", "aa") : r.AddFile("C", "Data/sub/b.txt") : r.AddFile("C", "Data/sub/deep/c.txt")
        r.AddFile("C", "Other/o.txt") : r.AddFile("D", "Music/m.txt")
        ' Drive C holds five files at several depths and D holds one, so the log must show 5, 1
        ' and a total of 6; "aa" is two bytes in Shift-JIS, which column 7 of a.txt must show.
        Dim log = r.Run("DRIVE:CD", "FILE:out")

        Dim rows = r.ReadCsv("out.csv")
        Assert.Equal("コンピュータ名", rows(0)(0))
        Assert.Equal({"a.txt", "b.txt", "c.txt", "m.txt", "o.txt", "root.txt"}, Names(rows))
        Assert.Contains("ドライブ名 :C ファイル数:5" & Environment.NewLine, log)
        Assert.Contains("ドライブ名 :D ファイル数:1" & Environment.NewLine, log)
        Assert.Contains("総ファイル数:6" & Environment.NewLine, log)
        Dim a = rows.Single(Function(c) c(3) = "a.txt")
        Assert.Equal(13, a.Length)
        Assert.Equal({ConsoleRun.Comp, "C", "txt", "2", "False"}, {a(0), a(1), a(6), a(7), a(12)})
        Assert.EndsWith("Data", a(4))
    End Sub

    <Fact>
    Public Sub AllListsEveryStandInDrive()
        Dim r As New ConsoleRun
        r.AddFile("C", "Data/c.txt") : r.AddFile("D", "Data/d.txt")
        ' /ALL must take both folders named like a drive, and column 1 of each row gives the drive
        ' letter.
        r.Run("DRIVE:/ALL", "FILE:all.csv")

        Assert.Equal({"C", "D"}, r.ReadCsv("all.csv").Skip(1).Select(Function(c) c(1)).OrderBy(Function(d) d).ToArray())
    End Sub

    <Fact>
    Public Sub TopCountWritesCountRowsAndSizeAddsTheirSizes()
        Dim r As New ConsoleRun
        r.AddFile("C", "root.txt") : r.AddFile("C", "Data/a.txt") : r.AddFile("C", "Data/sub/b.txt", "bbb")
        Directory.CreateDirectory(Path.Combine(r.Folder, "C:\", "Empty"))
        ' Both runs' logs are joined so that one string is searched; every file's text is one byte
        ' except "bbb", which gives 1 + 1 + 3 = 5 bytes over 3 files.
        Dim log = r.Run("DRIVE:C", "FILE:top", "/TOPCOUNT") & r.Run("DRIVE:C", "FILE:size", "/TOPCOUNT", "/SIZE")

        Dim top = r.ReadCsv("top.csv")
        Assert.All(top, Sub(c) Assert.Equal(6, c.Length))
        Dim topRows = Counts(top, 3, 5)
        Assert.Equal({"0/1", "2/1"}, {topRows("Empty"), topRows("sub")})
        Dim size = r.ReadCsv("size.csv")
        Assert.All(size, Sub(c) Assert.Equal(7, c.Length))
        Dim sizeRows = Counts(size, 3, 4)
        Assert.Equal({"0/0", "2/4"}, {sizeRows("Empty"), sizeRows("sub")})
        Assert.Contains("ドライブ名 :C ファイル数:3" & Environment.NewLine, log)
        Assert.Contains("ドライブ名 :C ファイル数:3 ファイルサイズ:5" & Environment.NewLine, log)
        Assert.Contains("総ファイル数:3総ファイルサイズ:5" & Environment.NewLine, log)
    End Sub

    <Fact>
    Public Sub TopCountWithXDLeavesTheNamedFoldersOut()
        Dim r As New ConsoleRun
        r.AddFile("C", "Data/keep/k1.txt") : r.AddFile("C", "Data/keep/in/k2.txt", "yy")
        r.AddFile("C", "Data/Skip/s.txt") : r.AddFile("C", "Other/o.txt") : r.AddFile("C", "Other/sub/o.txt")
        r.AddFile("D", "Music/live/m.txt", "zzzz")
        ' XD names the folders in a different case than on disk, so matching ignores case: Skip
        ' keeps a row of zeros, while Other and its sub folder get no row.
        Dim log = r.Run("DRIVE:CD", "FILE:xd", "/TOPCOUNT", "/SIZE", "XD:skip\other")

        Dim rows = Counts(r.ReadCsv("xd.csv"), 3, 4, 6)
        ' keep counts k1 and in/k2, which are 2 files of 1 + 2 = 3 bytes; Data shows the same
        ' because Skip adds nothing, and Music holds one 4-byte file; column 6 is 1 only for the
        ' folders right under a drive root.
        Assert.Equal("2/3/0", rows("keep"))
        Assert.Equal("0/0/0", rows("Skip"))
        Assert.Equal("2/3/1", rows("Data"))
        Assert.Equal("1/4/1", rows("Music"))
        Assert.False(rows.ContainsKey("Other") OrElse rows.ContainsKey("sub"))
        ' The total of 3 files and 1 + 2 + 4 = 7 bytes leaves out s.txt and both files below
        ' Other.
        Assert.Contains("総ファイル数:3 総ファイルサイズ:7" & Environment.NewLine, log)
    End Sub

    <Fact>
    Public Sub Utf8WritesTheListInUtf8()
        Dim r As New ConsoleRun
        r.AddFile("C", "Data/ファイル.txt")
        r.Run("DRIVE:C", "FILE:u8", "/UTF8")

        Dim bytes = File.ReadAllBytes(Path.Combine(r.Folder, "u8.csv"))
        ' The list must start with the UTF-8 byte order mark EF BB BF, and the Japanese name must
        ' read back unchanged.
        Assert.Equal({&HEF, &HBB, &HBF}, bytes.Take(3).Select(Function(b) CInt(b)).ToArray())
        Assert.Equal({"ファイル.txt"}, Names(r.ReadCsv("u8.csv", Text.Encoding.UTF8)))
    End Sub

    <Fact>
    Public Sub MissingIniIsWrittenWithDefaultsAndTheLogGoesBesideTheExe()
        Dim r As New ConsoleRun
        r.AddFile("C", "Data/a.txt")
        ' No INI is prepared, so the program must write one with its defaults; with logging off
        ' the log goes beside the exe, and without FILE the list goes into the csv folder.
        r.Run("DRIVE:C")

        Dim ini = r.ReadText("melraZo.exe.ini")
        Assert.Contains("ログファイルの出力:False", ini)
        Assert.Contains("ログファイルの保存期間:31", ini)
        Assert.Contains("調査結果ファイルの日付あり:False", ini)
        Assert.Contains("調査開始:", r.ReadText("logFileListCSV" & ConsoleRun.Comp & ".txt"))
        Assert.Equal({ConsoleRun.Comp & "_filelist.csv"}, r.Files("csv"))
    End Sub

    <Fact>
    Public Sub AnIniThatCannotBeWrittenLeavesTheListToRun()
        Dim r As New ConsoleRun
        r.AddFile("C", "Data/a.txt")
        ' A folder in the INI's place stands in for an exe folder the user may not write in.
        Directory.CreateDirectory(Path.Combine(r.Folder, "melraZo.exe.ini"))
        Dim log = r.Run("DRIVE:C", "FILE:out")
        Assert.Equal({"a.txt"}, Names(r.ReadCsv("out.csv")))
        Assert.Contains("終了しました.", log)
    End Sub

    <Fact>
    Public Sub IniTurnsOnTheLogFolderAndDateAndTimeInTheDefaultName()
        Dim r As New ConsoleRun
        r.AddFile("C", "Data/a.txt")
        r.WriteIni(True, dateAdd:=True, timeAdd:=True)
        r.Put("csv/" & ConsoleRun.Comp & "_filelist_20000101.csv")
        ' The list name gets an 8-digit date and a 6-digit time; Assert.Single also requires that
        ' the older list put into csv is gone after the run, and with logging on the log goes to
        ' the log folder.
        r.Run("DRIVE:C")

        Dim list = Assert.Single(r.Files("csv"))
        Assert.Matches("^" & Regex.Escape(ConsoleRun.Comp) & "_filelist_\d{8}_\d{6}\.csv$", list)
        Assert.Equal({"a.txt"}, Names(r.ReadCsv("csv/" & list)))
        Dim log = Assert.Single(r.Files("log"))
        Assert.Matches("^logFileListCSV_" & Regex.Escape(ConsoleRun.Comp) & "_\d{8}-\d{6}\.txt$", log)
        Assert.False(File.Exists(Path.Combine(r.Folder, "logFileListCSV" & ConsoleRun.Comp & ".txt")))
    End Sub

    <Fact>
    Public Sub LogsOlderThanTheRetentionDaysAreDeleted()
        Dim r As New ConsoleRun
        Dim header = "log/logFileListCSV_" & ConsoleRun.Comp & "_"
        r.AddFile("C", "Data/a.txt")
        r.WriteIni(True, keepDays:=3)
        r.Put(header & "20000101-000000.txt")
        r.Put(header & Now.AddDays(-3).ToString("yyyyMMdd") & "-000000.txt")
        r.Put("log/logFileListCSV_OTHERPC_20000101-000000.txt")
        ' With 3 days kept, the log from 2000 is deleted, while the one dated three days back and
        ' the other computer's log stay; with today's new log that leaves 3, and the new log must
        ' report one old log.
        r.Run("DRIVE:C")

        Dim logs = r.Files("log")
        Assert.Equal(3, logs.Length)
        Assert.DoesNotContain(Path.GetFileName(header & "20000101-000000.txt"), logs)
        Assert.Contains("logFileListCSV_OTHERPC_20000101-000000.txt", logs)
        Assert.Contains("過去ログ.1件", r.ReadText("log/" & logs.Single(Function(l) l.Contains(Now.ToString("yyyyMMdd")))))
    End Sub

    <Fact>
    Public Sub WrongArgumentsGiveAMessageAndValidLettersAreStillListed()
        Dim log = "logFileListCSV" & ConsoleRun.Comp & ".txt"
        ' Each case runs in a fresh folder: no DRIVE argument, six arguments, and the letter Q
        ' beside C; the log must hold the matching message.
        Dim cases = {({"FILE:x"}, "DRIVE:引数がありません."),
                     ({"DRIVE:C", "FILE:x", "a", "b", "c", "d"}, "設定された引数: DRIVE:C FILE:x a b c d"),
                     ({"DRIVE:CQ", "FILE:x"}, "無効:Q")}
        For Each wkCase In cases
            Dim r As New ConsoleRun
            r.AddFile("C", "Data/a.txt")
            r.Run(wkCase.Item1)
            Assert.Contains(wkCase.Item2, r.ReadText(log))
            ' Only the case with a valid C beside Q may write x.csv; the other two must stop
            ' before listing.
            Assert.Equal(wkCase.Item2 = "無効:Q", File.Exists(Path.Combine(r.Folder, "x.csv")))
        Next
    End Sub

    <Fact>
    Public Sub ExtKeepsOnlyTheNamedExtensionsInAnyCase()
        Dim r As New ConsoleRun
        r.AddFile("C", "r.LOG") : r.AddFile("C", "r.md") : r.AddFile("C", "Data/a.Txt") : r.AddFile("C", "Data/b.log") : r.AddFile("C", "Data/c.md")
        ' EXT is matched without regard to case, so r.LOG, a.Txt and b.log stay, in the root and
        ' below it, and both .md files are dropped.
        r.Run("DRIVE:C", "FILE:ext", "EXT:log\TXT")

        Assert.Equal({"a.Txt", "b.log", "r.LOG"}, Names(r.ReadCsv("ext.csv")))
    End Sub
End Class
