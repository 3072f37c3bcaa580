' Command-line tool that lists files on local hard drives into a tab-separated file and echoes
' progress to the console and a log file. Main reads or creates an INI in the pGetAppPath folder,
' parses DRIVE:, FILE:, EXT:, XD: and the /TOPCOUNT, /SIZE and /UTF8 switches, picks the drives,
' then calls one of two scanners. StartFileListCSVEnum writes either one row per file or
' per-folder count rows. StartFileListCSVEnumXD writes per-folder count rows and skips folders
' whose path contains an XD token. Every message goes through PutLog, which needs mFILE_LOG set
' first; at the end old logs are pruned and the INI is rewritten.
Option Strict Off
Option Explicit On


Module basFileListCSV
    ''' <summary>
    ''' Run settings passed by value into the scanners. GetAppIniSetting fills the four flags and
    ''' intDeleteNum from the INI; Main then adds datStart, strFilePutCSV and, just before pruning,
    ''' strFileLog. Because this is a Structure, each assignment or ByVal pass makes a copy, so a
    ''' change made inside a called method never reaches Main's copy.
    ''' </summary>
    Private Structure minfSetting
        Public bolPutLogFile As Boolean         'ログファイルを出力するか
        Public bolFileDateAdd As Boolean        'ログファイルに日付付与するか
        Public bolFileTimeAdd As Boolean        'ログファイルに時間付与するか
        Public bolGetEnum As Boolean            'EnumerateファイルListを使用するか
        ''' <summary>
        ''' Days of log retention. Main prunes only when this is above zero, and DeleteLogFile
        ''' removes logs whose date part is earlier than today minus this many days.
        ''' </summary>
        Public intDeleteNum As Integer
        ''' <summary>
        ''' Output path from FILE:, already made absolute and given .csv when it had no extension.
        ''' When empty, the scanners build their own name in a csv folder. Both scanners read
        ''' .Length on it, so it must not be Nothing; GetAppIniSetting sets it to an empty string
        ''' for that reason.
        ''' </summary>
        Public strFilePutCSV As String          '出力CSVファイル
        ''' <summary>
        ''' Path of the log in use for this run. Main copies mFILE_LOG here right before
        ''' DeleteLogFile, which compares against it so the current log is not pruned.
        ''' </summary>
        Public strFileLog As String             '出力ログファイル
        ''' <summary>
        ''' Start time of the run, set by Main after the INI is read; used in the start message and
        ''' in the elapsed-minutes figure of the closing message.
        ''' </summary>
        Public datStart As Date

    End Structure
    ''' <summary>
    ''' Separator between key and value, shared by INI lines and command-line arguments. Each key
    ''' constant ends with it because both parsers keep the separator in the name part: 'DRIVE:CD'
    ''' splits into 'DRIVE:' and 'CD'.
    ''' </summary>
    Private Const mKEY_KUGI As String = ":"
    ''' <summary>
    ''' INI keys. CreateIniSettingFile writes each key directly followed by its value, and
    ''' GetAppIniSetting matches the text up to and including the first colon against these exact
    ''' strings, so editing a key here changes the file format.
    ''' </summary>
    Private Const mKEY_LOG_FLG As String = "ログファイルの出力" & mKEY_KUGI
    Private Const mKEY_LOG_DELETE_NUM As String = "ログファイルの保存期間" & mKEY_KUGI

    Private Const mKEY_FILE_DATE_ADD As String = "調査結果ファイルの日付あり" & mKEY_KUGI
    Private Const mKEY_FILE_TIME_ADD As String = "調査結果ファイルの時間あり" & mKEY_KUGI
    ''' <summary>
    ''' Also logged as-is by Main when the enumerate setting is on.
    ''' </summary>
    Private Const mKEY_GET_ENUM As String = "EnumerateFilesを使用する" & mKEY_KUGI

    ''' <summary>
    ''' Fixed tokens placed in the per-drive disk-capacity row, so that row can be told apart from
    ''' ordinary file rows when the output is read back.
    ''' </summary>
    Public Const pKEY_DISK_INFO As String = "DISK-INFO"
    Public Const pKEY_DISK_TOTAL As String = "DISK-TOTAL"
    Public Const pKEY_DISK_FREE As String = "DISK-FREE"

    ''' <summary>
    ''' Full path of this run's log file. PutLog appends to it on every call, so Main assigns it
    ''' before its first PutLog call.
    ''' </summary>
    Private mFILE_LOG As String = ""

    ''' <summary>
    ''' Log file name prefix. Main appends the computer name and an underscore once at start-up;
    ''' DeleteLogFile strips this extended prefix when reading dates out of older log names.
    ''' </summary>
    Private mFILE_LOG_HEADER As String = "logFileListCSV_"

    ''' <summary>
    ''' Entry point. The steps run in a fixed order: settings, argument parsing, log path, drive
    ''' selection, scan, log pruning, INI rewrite and closing message. Problems in arguments or
    ''' drives are logged rather than thrown. When no drive survives, wkDriveLast stays -1, the scan
    ''' is skipped, and the later steps still run.
    ''' </summary>
    Sub Main()
        Dim wkApp As String = System.IO.Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim wkMsg As String = ""

        Dim wkErr As Boolean = False
        Dim wkHDDList() As String = Nothing
        Dim wkDriveList() As String = Nothing

        Dim wkArgu() As String

        ' Signals whether any drive was chosen: -1 means none, and the scan block further down is
        ' skipped.
        Dim wkDriveLast As Integer = -1
        Dim wkParaDrive As String = ""
        Dim wkParaFile As String = ""
        Dim wkParaExt As String = ""
        Dim wkParaXD As String = ""
        Dim wkTopCount As Boolean = False
        Dim wkExcept As Boolean = False
        Dim wkSize As Boolean = False
        Dim wkUTF8 As Boolean = False
        Dim wkP As String = ""
        Dim wkA As Integer = 0
        Dim wkB As Integer = 0


        ' Folder that holds the INI, the log folder, the fixed-name log and, by default, the csv
        ' output folder.
        Dim wkPath_App As String = basFile.pGetAppPath
        ' The INI name is the executable's file name with '.ini' appended, e.g. 'Tool.exe' gives
        ' 'Tool.exe.ini', joined onto the pGetAppPath folder just below.
        Dim wkFileSetting As String = wkApp & ".ini"
        Dim wkPath_Log As String = basFile.pAdd_PathFileNet(wkPath_App, "log")
        Dim wkExist As Boolean = False

        Dim wkCurDrive As String = ""
        Dim wkErrDrive As String = ""

        Dim wkErrDriveNum As Integer = 0

        Dim infSetting As New minfSetting

        Dim wkC As Integer = 0
        Dim wkParaName As String = ""
        Dim wkParaValue As String = ""

        'ini設定ファイルを読み込む
        wkFileSetting = basFile.pAdd_PathFileNet(wkPath_App, wkFileSetting)
        ' A default INI is written before reading when the check fails, so a first run still finds
        ' every key and leaves an editable template behind.
        basComm.pRetVal = basFile.pChk_File(wkFileSetting)
        If basComm.pRetVal = basComm.eRetCode.failed Then
          'INIファイルがない場合は、作成する
          CreateIniSettingFile(wkFileSetting, True, infSetting)
        End If
        ' Every setting now comes from the file, or from GetAppIniSetting's defaults for keys it
        ' did not find.
        infSetting = GetAppIniSetting(wkFileSetting)
        ' Structure assignment copies, so infSettingIni keeps the values exactly as read,
        ' untouched by the argument and log-path changes made to infSetting below; it is what gets
        ' written back to the INI at the end.
        Dim infSettingIni As minfSetting = infSetting
        ' Set after the copy above, so only the working settings carry the start time.
        infSetting.datStart = Now()

        '           引数の説明
        '       DRIVE:        ドライブ名
        '                       複数指定可能(連続して指定)：例:CD
        '       FILE:        出力ファイル名:
        '       (EXT:)        拡張子:複数指定可能.の指定は行わない
        '                       複数指定する場合は￥で分割
        wkMsg = wkApp & " <半角スペース> DRIVE:/ALL(全てのハードディスクを調査) [FILE:(出力ファイル名)] [EXT:(拡張子)]"
        ' The usage text is built up front but only reaches the console and log when argument
        ' checking sets wkErr; the lines that follow overwrite wkMsg only after that check.
        wkMsg = wkMsg & vbCrLf & wkApp & " <半角スペース> DRIVE:[ドライブ名](複数指定可) [FILE:(出力ファイル名)] [EXT:(拡張子)]"
        wkMsg = wkMsg & vbCrLf & wkApp & " [/TOPCOUNT(ドライブ直下のファイル数のみ出力(拡張子指定無効))"
        wkMsg = wkMsg & vbCrLf & wkApp & " [/SIZE(ドライブ直下のファイルサイズ合計を出力(拡張子指定無効))"
        wkMsg = wkMsg & vbCrLf & wkApp & " (出力ファイル名)に空白を含む場合は、ダブルコーテーションの付与が必要"
        wkMsg = wkMsg & vbCrLf & wkApp & " (拡張子)を複数指定する場合は\で分割"
        ':を含む場合は、ダブルコーテーションの付与が必要

        'ファイル名にコンピュータ名をつける
        mFILE_LOG_HEADER = mFILE_LOG_HEADER & basComm.pGetComputerName & "_"

        ' GetCommandLineArgs returns the program path as element 0, so the parsing loops start at
        ' 1 and the limit of 6 elements allows five user arguments.
        wkArgu = System.Environment.GetCommandLineArgs()

        '--- 引数チェック
        If wkArgu.Length = 0 Then
            wkErr = True
            wkMsg = wkMsg & vbCrLf & "引数がありません."
        ElseIf wkArgu.Length > 6 Then
            ' More than five user arguments is rejected; the arguments as given are appended to
            ' the usage text so the log shows what was received.
            wkErr = True
            wkP = "設定された引数:"
            For wkA = 1 To wkArgu.Length - 1
                wkP = wkP & " " & wkArgu(wkA)
            Next wkA
            wkMsg = wkMsg & vbCrLf & wkP
        Else
            '-------------------------------------------------
            'コマンドラインの設定を取得
            '   以下の処理は、コマンドラインの項目が前後しても動作するように作成
            '       ドライブ名
            '       ファイル名(FILE:)（省略可能）
            '-------------------------------------------------
            For wkA = 1 To wkArgu.Length - 1
                ' Arguments without a colon are switches; those with one are KEY:VALUE pairs split
                ' at the first colon only, so 'FILE:C:\out\list' gives the name 'FILE:' and the
                ' value 'C:\out\list'. Order of arguments does not matter.
                wkP = wkArgu(wkA)
                wkC = InStr(wkP, mKEY_KUGI)
                If wkC = 0 Then

                    ' Switches match case-insensitively and as substrings, so '/topcount' and
                    ' '/TOPCOUNT' both set the flag. Each switch needs its own argument, and an
                    ' argument that contains a colon is never tested as a switch.
                    wkC = InStr(wkP.ToUpper, "/TOPCOUNT")
                    If wkC > 0 Then
                        wkTopCount = True
                    End If
                    'フォルダ別ファイルサイズ合計を出力
                    wkC = InStr(wkP.ToUpper, "/SIZE")
                    If wkC > 0 Then
                        wkSize = True
                    End If
                    wkC = InStr(wkP.ToUpper, "/UTF8")
                    If wkC > 0 Then
                        wkUTF8 = True
                    End If
                Else
                    ' InStr is 1-based: for 'DRIVE:CD' wkC is 6, Mid(wkP, 1, 6) gives 'DRIVE:' and
                    ' Mid(wkP, 7) gives 'CD'. Unknown names fall through the Select and are
                    ' ignored; a repeated name keeps its last value.
                    wkParaName = Mid(wkP, 1, wkC)
                    wkParaValue = Mid(wkP, wkC + 1)
                    Select Case wkParaName.ToUpper

                        Case "DRIVE:"
                            ' The value is a run of drive letters such as 'CD', or '/ALL' for
                            ' every hard disk; both forms are handled after the log path is set.
                            wkParaDrive = wkParaValue

                        Case "FILE:"
                            '出力ファイル名
                            wkParaFile = wkParaValue

                        Case "EXT:"
                            wkParaExt = wkParaValue
                        Case "XD:"
                            ' XD: is only acted on together with /TOPCOUNT, where Main chooses the
                            ' exclusion scanner.
                            wkParaXD = wkParaValue
                    End Select
                End If
            Next
            '-------------------------------------------------
            ' 値チェック
            '-------------------------------------------------
            If wkParaDrive.Length = 0 Then
                ' DRIVE: is the only mandatory argument; FILE:, EXT:, XD: and the switches all
                ' have defaults.
                wkErr = True
                wkMsg = wkMsg & vbCrLf & "DRIVE:引数がありません."
            End If
            If wkParaFile.Length = 0 Then
            Else
                ' When pGetFilePathName2FileName returns the argument unchanged, the argument is
                ' joined onto the pGetAppPath folder, so a bare 'list' becomes that folder plus
                ' 'list', and then 'list.csv' below.
                wkP = basFile.pGetFilePathName2FileName(wkParaFile)
                If wkP = wkParaFile Then
                    '相対パスをフルパスに
                    wkParaFile = basFile.pAdd_PathFileNet(basFile.pGetAppPath, wkParaFile)
                End If
                '拡張子を取得
                wkP = basFile.pGetFileName2ExtendNameNet(wkParaFile)
                System.Console.WriteLine("EXTEND=" & wkP)
                ' An empty extension gets '.csv' appended; a name that already has any extension
                ' is kept as given.
                If wkP.Length = 0 Then
                    wkParaFile = wkParaFile & ".csv"
                End If
                infSetting.strFilePutCSV = wkParaFile
            End If

        End If

        '-------------------------------------------------
        ' ログファイルをセット
        '-------------------------------------------------
        If infSetting.bolPutLogFile = True Then
            basFile.pCreateFolder(wkPath_Log)
            mFILE_LOG = basFile.pAdd_PathFileNet(wkPath_Log, _
                mFILE_LOG_HEADER & Format(Now, "yyyyMMdd-HHmmss") & ".txt")
        Else
            ' With logging off in the INI, messages still go to one fixed file in the app folder,
            ' named from the header with every underscore removed, e.g. computer 'PC1' gives
            ' 'logFileListCSVPC1.txt'. The flag is forced on and the previous copy is deleted
            ' first, so the file holds only this run.
            mFILE_LOG = basFile.pAdd_PathFileNet(wkPath_App, _
                mFILE_LOG_HEADER.Replace("_", "") & ".txt")
            infSetting.bolPutLogFile = True
            basFile.pFileDelete(mFILE_LOG, "")
        End If
        '-------------------------------------------------
        ' 引数に誤りがあった場合はエラーを出力
        '-------------------------------------------------
        If wkErr = True Then
            ' Argument errors are logged together with the usage text; wkDriveLast stays -1, so no
            ' scan follows.
            wkP = "引数が不正です." & vbCrLf & wkMsg
            PutLog(wkP, infSetting.bolPutLogFile)

        'コマンドラインで/ALLが設定された時は、とても長い時間かかるので警告等は行わない
        ElseIf wkParaDrive.ToUpper = "/ALL" Then
            '-------------------------------------------------
            ' 全てのハードディスクドライブを取得
            '-------------------------------------------------
            wkDriveList = basFile.pGetHDDDriveList()
            ' Every drive from pGetHDDDriveList is scanned. Each entry is cut to its first
            ' character, the drive letter, which the scanners turn into a root path by appending
            ' ':\'.
            For wkA = 0 To wkDriveList.Length - 1
                'ドライブ名を中抜き
                wkDriveList(wkA) = wkDriveList(wkA).Substring(0, 1)
            Next wkA
            ' In this branch wkDriveLast holds the count of drives, while the other branch holds
            ' the last index. Later code only compares it with -1, so either meaning works.
            wkDriveLast = wkDriveList.Length

        Else
            '-------------------------------------------------
            ' 設定されているHDDの一覧を取得
            '-------------------------------------------------
            wkHDDList = basFile.pGetHDDDriveList()

            '-------------------------------------------------
            '　調査ドライブチェック(指定されているHDDが存在するか？)
            '-------------------------------------------------
            wkP = wkParaDrive.ToUpper
            '要求されたドライブがHDDとして存在するかチェック
            For wkA = 0 To wkP.Length - 1
                wkExist = False
                wkCurDrive = wkP.Substring(wkA, 1)
                '調査対象のドライブがHDDとして存在するかチェック
                For wkB = 0 To wkHDDList.Length - 1
                    If wkHDDList(wkB).IndexOf(wkCurDrive) > -1 Then
                        wkExist = True
                        Exit For
                    End If
                Next wkB
                ' Missing letters are gathered into a 'X' or 'X,Y' string for one message; present
                ' letters are appended to wkDriveList, which grows one slot at a time with ReDim
                ' Preserve while wkDriveLast tracks its last index.
                If wkExist = False Then
                    'HDD一覧に存在しないドライブが指定されている
                    wkErrDriveNum = wkErrDriveNum + 1
                    If wkErrDriveNum = 1 Then
                        wkErrDrive = wkCurDrive
                    Else
                        wkErrDrive = wkErrDrive & "," & wkCurDrive
                    End If
                Else
                    wkDriveLast = wkDriveLast + 1
                    ReDim Preserve wkDriveList(wkDriveLast)
                    wkDriveList(wkDriveLast) = wkCurDrive
                End If
            Next wkA

            ' Invalid letters are only reported; valid ones are still scanned. With 'CQ' and no Q
            ' drive, C is scanned and Q is listed as invalid.
            If wkErrDriveNum > 0 Then
                wkMsg = "引数で指定されたドライブが無効です." & vbCrLf & "引数:" & wkP & vbCrLf & "無効:" & wkErrDrive
                PutLog(wkMsg, infSetting.bolPutLogFile)
            End If
        End If

        '-------------------------------------------------
        ' ファイル一覧の作成開始
        '-------------------------------------------------
        If wkDriveLast > -1 Then
            wkMsg = "調査開始:" & Format(infSetting.datStart, "yyyy/MM/dd HH:mm:ss")
            PutLog(wkMsg, infSetting.bolPutLogFile)
            wkMsg = "Version :" & basComm.pGetAppVersion(True)
            PutLog(wkMsg, infSetting.bolPutLogFile)
            wkMsg = "Computer Name :" & basComm.pGetComputerName()
            PutLog(wkMsg, infSetting.bolPutLogFile)
            If basComm.pIsAdministrator = True Then
                wkMsg = "管理者権限で実行"
                PutLog(wkMsg, infSetting.bolPutLogFile)
            End If

            wkMsg = "App UserName :" & System.Environment.UserName
            PutLog(wkMsg, infSetting.bolPutLogFile)
            If infSetting.bolGetEnum = True Then
                wkMsg = mKEY_GET_ENUM
                PutLog(wkMsg, infSetting.bolPutLogFile)
            End If

            wkMsg = " 引数:DRIVE=" & wkParaDrive & " (調査対象ドライブ)"
            If wkParaFile.Length = 0 Then
            Else
                wkMsg = wkMsg & vbCrLf & " 引数:FILE =" & wkParaFile & " (出力ファイル名)"
            End If
            ' XD: is shown and wkExcept is set only in /TOPCOUNT mode. In that mode EXT: is not
            ' shown, and it does not filter the count rows, which are per folder.
            If wkTopCount = True Then
                wkMsg = wkMsg & vbCrLf & " 引数:/TOPCOUNT (ドライブ直下のフォルダ内のファイル件数のみ出力(拡張子指定は無効))"
                If wkParaXD.Length = 0 Then
                Else
                    wkMsg = wkMsg & vbCrLf & " 引数:XD =" & wkParaXD & " (除外フォルダ)"
                    wkExcept = True
                End If
            Else
                If wkParaExt.Length = 0 Then
                Else
                    wkMsg = wkMsg & vbCrLf & " 引数:EXT  =" & wkParaExt & " (拡張子指定)"
                End If
            End If
            ' /UTF8 only changes the encoding of the listing scanner's output.
            If wkUTF8 = True Then
                wkMsg = wkMsg & vbCrLf & " 引数:Encode=UTF8で保存"
            End If
            PutLog(wkMsg, infSetting.bolPutLogFile)
            wkMsg = "設定"
            wkMsg = wkMsg & vbCrLf & " ログ出力:" & infSetting.bolPutLogFile.ToString
            If infSetting.bolPutLogFile = True Then
                wkMsg = wkMsg & vbCrLf & " ログファイル保存期間:" & infSetting.intDeleteNum.ToString
            End If
            wkMsg = wkMsg & vbCrLf & " 出力ファイルへの日付付与:" & infSetting.bolFileDateAdd.ToString
            PutLog(wkMsg, infSetting.bolPutLogFile)
            wkMsg = " 出力ファイルへの時間付与:" & infSetting.bolFileTimeAdd.ToString
            PutLog(wkMsg, infSetting.bolPutLogFile)

            ' Builds the drive list for the log in the form 'C,D'.
            For wkA = 0 To wkDriveList.Length - 1
                If wkA = 0 Then
                    wkMsg = "調査ドライブ:" & wkDriveList(wkA)
                Else
                    wkMsg = wkMsg & "," & wkDriveList(wkA)
                End If
            Next

            PutLog(wkMsg, infSetting.bolPutLogFile)
            ' The exclusion scanner is chosen only for /TOPCOUNT with an XD: value; it takes no
            ' EXT: or /UTF8 argument and writes Shift-JIS.
            If wkExcept = True Then
                Call StartFileListCSVEnumXD(infSetting, wkDriveList, wkParaXD, wkSize)
            Else
                Call StartFileListCSVEnum(infSetting, wkDriveList, wkParaExt, wkTopCount, _
                    wkSize, wkUTF8)
            End If
        End If

        ' Pruning runs whenever the retention is positive, even if no scan took place; the current
        ' log path is handed over so DeleteLogFile skips it.
        If infSetting.intDeleteNum > 0 Then
            infSetting.strFileLog = mFILE_LOG
            'ログ削除
            basFile.pCreateFolder(wkPath_Log)
            Call DeleteLogFile(infSetting, wkPath_Log)
        End If

        ' The INI is rewritten on every run from the settings as read, so a log setting that is off
        ' stays off although this run logged to the file beside the exe. Missing keys and the "#"
        ' help lines come back, but any other text added by hand is lost.
        CreateIniSettingFile(wkFileSetting, False, infSettingIni)

        ' DateDiff by minute counts minute boundaries crossed, so a run from 10:00:50 to 10:01:10
        ' reports 1 minute, while a longer run inside one clock minute reports 0.
        wkMsg = "終了しました.処理時間 : " & CStr(DateDiff(DateInterval.Minute, infSetting.datStart, Now)) & " 分"
        wkMsg = wkMsg & vbCrLf & "------------------------------------------------"
        PutLog(wkMsg, infSetting.bolPutLogFile)

    End Sub

    ''' <summary>
    '''設定ドライブのファイル一覧を作成(ファイル収集高速版)
    ''' </summary>
    ''' <param name="strDriveList">調査ドライブ名</param>
    ''' <param name="strExtend">EXT設定されている拡張子</param>
    ''' <remarks></remarks>
    Private Sub StartFileListCSVEnum(ByVal infSetting As minfSetting, ByVal strDriveList() As String, _
        ByVal strExtend As String, ByVal bolTopCount As Boolean, ByVal bolSize As Boolean, _
        ByVal bolUTF8 As Boolean)
        ' Output starts with one header row chosen by mode, then for each drive: a disk-capacity
        ' row, the root files, then each top-level folder in turn. Listing mode writes one
        ' PutLineFormatString row per file passing the extension filter; /TOPCOUNT mode writes
        ' count rows instead. Errors at folder level are logged and skipped, so one unreadable
        ' folder does not end the drive.
        Dim wkDrive As Integer = 0
        Dim wkFile As Integer = 0
        Dim wkA As Integer = 0
        Dim wkPath As String = basFile.pAdd_PathFileNet(basFile.pGetAppPath, "csv")
        Dim wkFilePutCSV As String = ""
        Dim wkFileGet As String = ""
        Dim wkBuff As String = ""
        Dim wkMsg As String = ""
        Dim wkSW As System.IO.StreamWriter = Nothing


        Dim wkFName() As String = Nothing

        Dim infF As New basFile.pinfFile
        ' wkEnumFolder holds the drive's top-level folders, wkEnumFolderS a top folder plus its
        ' direct subfolders, wkEnumFolder_L one of those plus, for subfolders, every folder below.
        ' All are lazy, so folder errors surface while looping, inside the Try that wraps that
        ' loop.
        Dim wkEnumFolder, wkEnumFolderS, wkEnumFolder_L As IEnumerable(Of String)

        Dim wkComp As String = basComm.pGetComputerName
        ' Counts and sizes are held as Double, which holds drive-sized totals, and they are
        ' printed with the '#,##0' format in the log.
        Dim wkFileNum As Double = 0
        Dim wkDriveNum As Double = 0
        Dim wkDriveNumTotal As Double = 0

        Dim wkFileNumAll As Double = 0
        Dim wkFileNumExt As Double = 0
        Dim wkFileNumExtAll As Double = 0

        Dim wkFolderName As String = ""
        Dim wkFolderNameS As String = ""
        Dim wkFolderNameL As String = ""
        Dim wkSizeD As Double = 0
        Dim wkSizeF As Double = 0

        Dim wkSizeFT As Double = 0

        Dim wkParaExtend_L() As String = Nothing
        Dim wkParaExtLast As Integer = -1
        Dim wkFlg As Boolean = False

        ' One timestamp for the whole run, used for the date column and the disk-capacity row; the
        ' per-row time column takes Now at the moment the row is written.
        Dim wkNow As DateTime = Now
        Dim wkFInfo As System.IO.FileInfo = Nothing
        Dim wkTimeAdd As String = ""
        Dim wkFolder As String = ""
        Dim wkTop As String = ""

        Const wkFileCSVHeader As String = "filelist"

        '-------------------------------------------------
        ' ファイル名作成
        '   ＊wkFileGet は一時ファイル用
        '-------------------------------------------------
        If infSetting.strFilePutCSV.Length > 0 Then
            wkFilePutCSV = infSetting.strFilePutCSV
        Else
            '日付を付与するか判断
            If infSetting.bolFileDateAdd = True Then
                wkTimeAdd = "_" & Format(Now, "yyyyMMdd")
            End If
            '時間を付与するか判断
            If infSetting.bolFileTimeAdd = True Then
                wkTimeAdd = wkTimeAdd & "_" & Format(Now, "HHmmss")
            End If
            wkFilePutCSV = basComm.pGetComputerName & "_" & wkFileCSVHeader & wkTimeAdd & ".csv"
            ' wkFileGet is a wildcard matching any earlier output of this computer in the csv
            ' folder, with or without date and time suffixes; it is handed to pFileDelete before
            ' the new file is checked and created.
            wkFileGet = basComm.pGetComputerName & "_" & wkFileCSVHeader & "*.csv"

            basFile.pCreateFolder(wkPath)
            wkFilePutCSV = basFile.pAdd_PathFileNet(wkPath, wkFilePutCSV)
            wkFileGet = basFile.pAdd_PathFileNet(wkPath, wkFileGet)
            '念のため一時ファイルを削除
            basFile.pFileDelete(wkFileGet, "")

        End If
        ' An existing target is deleted. If it still exists after that, it is treated as in use,
        ' logged, and the method returns before any writer is opened, so nothing is written for
        ' this run.
        basComm.pRetVal = basFile.pChk_File(wkFilePutCSV)
        If basComm.pRetVal = basComm.eRetCode.failed Then
        Else
            '出力ファイル名に同名のファイルが存在している場合は削除
            basFile.pFileDelete(wkFilePutCSV, "")
            basComm.pRetVal = basFile.pChk_File(wkFilePutCSV)
            If basComm.pRetVal = basComm.eRetCode.failed Then
            Else
                'ファイル存在している場合はエラー通知終了
                wkMsg = "出力先ファイルが使用中です." & vbCrLf & wkFilePutCSV
                PutLog(wkMsg, infSetting.bolPutLogFile)
                Exit Sub
            End If
        End If
        wkMsg = "出力先:" & wkFilePutCSV
        PutLog(wkMsg, infSetting.bolPutLogFile)
        Try
            '拡張子チェック用に配列作成
            If strExtend.Length = 0 Then

            Else
                ' EXT: holds one extension or several separated by backslashes, e.g. 'txt\LOG'
                ' becomes {'txt', 'log'}. Both sides are lowercased, so matching ignores case.
                ' wkParaExtLast stays -1 when EXT: is empty, which lets every file pass.
                If strExtend.IndexOf("\") = -1 Then
                    ReDim wkParaExtend_L(0)
                    wkParaExtend_L(0) = strExtend.ToLower
                    wkParaExtLast = 0
                Else
                    wkParaExtend_L = strExtend.Split("\")
                    wkParaExtLast = wkParaExtend_L.Count - 1
                    For wkA = 0 To wkParaExtLast
                        wkParaExtend_L(wkA) = wkParaExtend_L(wkA).ToLower
                    Next wkA
                End If
            End If

            'ファイルオープン
            If bolUTF8 = False Then
                ' Shift-JIS is the default encoding and /UTF8 switches to UTF-8; the False
                ' argument truncates any existing file rather than appending.
                wkSW = New System.IO.StreamWriter(wkFilePutCSV, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Else
                wkSW = New System.IO.StreamWriter(wkFilePutCSV, False, System.Text.Encoding.UTF8)
            End If

            ' Header columns depend on mode: count headers get a size column only with /SIZE, and
            ' the listing header has the 13 columns PutLineFormatString produces.
            If bolTopCount = True Then
                If bolSize = False Then
                    wkBuff = "調査日" & vbTab & "コンピュータ名" & vbTab & "ドライブ名" & vbTab & "ファイル数" & vbTab & "日時" & vbTab & "トップフォルダフラグ"
                Else
                    wkBuff = "調査日" & vbTab & "コンピュータ名" & vbTab & "ドライブ名" & vbTab & "ファイル数" & vbTab & "ファイルサイズ" & vbTab & "日時" & vbTab & "トップフォルダフラグ"
                End If
            Else
                wkBuff = "コンピュータ名" & vbTab & "ドライブ名" & vbTab & "フルファイル名" & vbTab & "ファイル名" & vbTab & "フォルダ名" & vbTab & "フォルダ名_ルート" & vbTab & "拡張子" & vbTab & "ファイルサイズ" & vbTab & "作成日" & vbTab & "変更日" & vbTab & "アクセス日" & vbTab & "ファイル属性" & vbTab & "読み取り専用"
            End If
            wkSW.WriteLine(wkBuff)
            '-------------------------------------------------
            ' 2軸（ドライブ）ループ
            '-------------------------------------------------
            For wkDrive = 0 To strDriveList.Length - 1
                ' Per-drive counters restart here; wkFileNumAll and wkSizeFT are not reset, so
                ' they carry totals across all drives.
                wkFileNum = 0
                wkDriveNumTotal = 0
                wkFileNumExtAll = 0
                wkSizeF = 0
                wkMsg = "ドライブ名:" & strDriveList(wkDrive)
                PutLog(wkMsg, infSetting.bolPutLogFile)

                'ドライブ単位のディスク容量結果を作成(Byte)
                Try
                    ' The disk-capacity row is written in both modes and carries
                    ' DriveInfo.TotalSize and TotalFreeSpace in bytes plus the run timestamp. A
                    ' drive DriveInfo cannot read, such as one that is not ready, simply gets no
                    ' row because the Catch is empty.
                    Dim wkDriveInfo As New System.IO.DriveInfo(strDriveList(wkDrive))
                    wkBuff = wkComp
                    wkBuff = wkBuff & vbTab & strDriveList(wkDrive)
                    wkBuff = wkBuff & vbTab & pKEY_DISK_INFO
                    'ドライブ直下ファイル一覧
                    wkBuff = wkBuff & vbTab & pKEY_DISK_INFO
                    'ディスク容量
                    wkBuff = wkBuff & vbTab & pKEY_DISK_TOTAL
                    '空き容量
                    wkBuff = wkBuff & vbTab & pKEY_DISK_FREE
                    wkBuff = wkBuff & vbTab & wkDriveInfo.TotalSize.ToString
                    wkBuff = wkBuff & vbTab & wkDriveInfo.TotalFreeSpace.ToString
                    '作成日
                    wkBuff = wkBuff & vbTab & Format(wkNow, "yyyy/MM/dd HH:mm:ss")
                    '変更日
                    wkBuff = wkBuff & vbTab & Format(wkNow, "yyyy/MM/dd HH:mm:ss")
                    'アクセス日
                    wkBuff = wkBuff & vbTab & Format(wkNow, "yyyy/MM/dd HH:mm:ss")
                    wkBuff = wkBuff & vbTab & pKEY_DISK_INFO
                    'ファイル数 
                    wkBuff = wkBuff & vbTab & "0"

                    wkSW.WriteLine(wkBuff)
                Catch ex As Exception

                End Try

                '先にドライブ直下のファイル一覧を作成
                wkFName = IO.Directory.GetFiles(strDriveList(wkDrive) & ":\", "*", System.IO.SearchOption.TopDirectoryOnly)
                Try
                    ' Root files start the drive's count and add to the overall count. In
                    ' /TOPCOUNT mode they only add their sizes to wkSizeF and get no row of their
                    ' own.
                    wkDriveNumTotal = wkFName.Length
                    wkFileNumAll = wkFileNumAll + wkFName.Length
                    For wkFile = 0 To wkFName.Length - 1
                        wkFlg = False
                        infF = basFile.pGetFileInfo(wkFName(wkFile), False, True)
                        ' Extension filter: with no EXT: every file passes, otherwise the first
                        ' matching entry sets wkFlg. Only listing mode acts on wkFlg.
                        If wkParaExtLast = -1 Then
                            '拡張子指定無し
                            wkFlg = True
                        Else
                            For wkA = 0 To wkParaExtLast
                                If infF.Extend.ToLower = wkParaExtend_L(wkA) Then
                                    wkFlg = True
                                    Exit For
                                End If
                            Next wkA
                        End If

                        'インデント１
                        If bolTopCount = True Then
                            wkSizeF = wkSizeF + infF.Size
                        Else
                            If wkFlg = True Then
                                wkBuff = PutLineFormatString(wkComp, strDriveList(wkDrive), infF)
                                wkSW.WriteLine(wkBuff)
                            End If
                        End If
                    Next wkFile

                Catch ex As Exception

                End Try

                'ドライブ直下のFolderのファイル一覧作成
                wkEnumFolder = _
                    IO.Directory.EnumerateDirectories(strDriveList(wkDrive) & ":\", _
                    "*", System.IO.SearchOption.TopDirectoryOnly)

                ' Each top-level folder gets fresh counters: wkFileNum, wkSizeD and wkFileNumExt
                ' restart at 0 and build up over everything beneath that folder.
                Try
                    For Each wkFolderName In wkEnumFolder
                        wkFileNumExt = 0
                        wkFileNum = 0
                        wkSizeD = 0
                        'インデント2
                        wkMsg = " フォルダ名     " & wkFolderName
                        PutLog(wkMsg, infSetting.bolPutLogFile)
                        'フォルダ数チェック用にDir命令
                        Try
                            'フォルダが存在しない場合そのままスルーするため
                            'インデント３
                            wkEnumFolderS = {wkFolderName}.Concat( _
                                IO.Directory.EnumerateDirectories(wkFolderName, _
                                "*", System.IO.SearchOption.TopDirectoryOnly))

                            ' For a top folder T with subfolders A and B, this loop visits T, then
                            ' A, then B; the inner loop expands A and B to every folder beneath
                            ' them, while T stays on its own.
                            For Each wkFolderNameS In wkEnumFolderS
                                'インデント3開始
                                Try
                                    ' wkFolderNameS itself comes first, then every folder at
                                    ' any depth below it. The top folder stands first among
                                    ' wkEnumFolderS and gives only its own files, so each file
                                    ' is listed once. An inaccessible folder met during
                                    ' enumeration throws out of the For Each. The Catch below
                                    ' then logs "Error Sub" and moves on to the next
                                    ' wkFolderNameS.
                                    wkEnumFolder_L = {wkFolderNameS}
                                    If wkFolderNameS <> wkFolderName Then
                                        wkEnumFolder_L = wkEnumFolder_L.Concat( _
                                            IO.Directory.EnumerateDirectories(wkFolderNameS, _
                                            "*", System.IO.SearchOption.AllDirectories))
                                    End If

                                    ' Each folder's files are read with TopDirectoryOnly, so a
                                    ' folder contributes only its direct files; deeper files come
                                    ' from their own entries in wkEnumFolder_L.
                                    For Each wkFolderNameL In wkEnumFolder_L
                                        '-------------------------------------------------
                                        ' 3軸（フォルダ）のループ
                                        '-------------------------------------------------

                                        Try

                                            Dim wkInfFolder As New System.IO.DirectoryInfo(wkFolderNameL)
                                            Dim wkEnumFile_all As IEnumerable(Of System.IO.FileInfo)
                                            wkEnumFile_all = wkInfFolder.EnumerateFiles("*", System.IO.SearchOption.TopDirectoryOnly)

                                            ' Count runs the enumeration once and the For Each
                                            ' loops below run it again, so the folder is read
                                            ' twice. wkFileNum keeps adding across folders, making
                                            ' it a running total for the whole top folder rather
                                            ' than a count for this one folder.
                                            wkFileNum = wkFileNum + wkEnumFile_all.Count
                                            ' Zero means nothing has been found so far in this top
                                            ' folder. In /TOPCOUNT mode a row with count 0 is
                                            ' still written, so empty folders appear in the
                                            ' output.
                                            If wkFileNum = 0 Then
                                                wkSizeD = 0
                                                If bolSize = False Then
                                                    wkMsg = " フォルダ名     " & basComm.pAddRightSpace(wkFolderNameS, 20) & " ファイル数:" & basComm.pAddLeftSpace(wkFileNum.ToString("#,##0"), 10)
                                                Else
                                                    wkMsg = " フォルダ名     " & basComm.pAddRightSpace(wkFolderNameS, 20) & " ファイル数:" & basComm.pAddLeftSpace(wkFileNum.ToString("#,##0"), 10) & " ファイルサイズ:" & basComm.pAddLeftSpace(wkSizeD.ToString("#,##0"), 10)
                                                End If
                                                ' /TOPCOUNT rows are labelled with wkFolderNameS,
                                                ' the level-one folder, and carry the running total;
                                                ' the last column is always '1' here.
                                                If bolTopCount = True Then
                                                    If bolSize = False Then
                                                        wkBuff = wkNow.ToString("yyyy/MM/dd") & vbTab & wkComp & vbTab & wkFolderNameS & vbTab & wkFileNum & vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & "1"
                                                    Else
                                                        wkBuff = wkNow.ToString("yyyy/MM/dd") & vbTab & wkComp & vbTab & wkFolderNameS & vbTab & wkFileNum & vbTab & wkSizeD & vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & "1"
                                                    End If
                                                    wkSW.WriteLine(wkBuff)
                                                Else

                                                End If
                                            Else
                                                ' Example: T holds 2 files, subfolder S holds 3
                                                ' directly and 4 more in S\X; the rows read T 2,
                                                ' then S 5, then S 9, one per folder visited.
                                                If bolTopCount = True Then
                                                    If bolSize = False Then
                                                        wkBuff = wkNow.ToString("yyyy/MM/dd") & vbTab & wkComp & vbTab & wkFolderNameS & vbTab & wkFileNum & vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & "1"
                                                        wkMsg = " フォルダ名     " & basComm.pAddRightSpace(wkFolderNameS, 20) & " ファイル数:" & basComm.pAddLeftSpace(wkFileNum.ToString("#,##0"), 10)
                                                    Else
                                                        ' /SIZE adds each file's length to wkSizeD, which,
                                                        ' like wkFileNum, accumulates across the top folder.
                                                        ' A file that cannot be read is skipped by the empty
                                                        ' Catch, so the size leaves it out while the count,
                                                        ' taken from Count, still includes it.
                                                        For Each wkInfFile As System.IO.FileInfo In wkEnumFile_all
                                                            Try
                                                                wkFInfo = New System.IO.FileInfo(wkInfFile.FullName)
                                                                wkSizeD = wkSizeD + wkFInfo.Length
                                                            Catch ex As Exception

                                                            End Try
                                                        Next wkInfFile
                                                        wkBuff = wkNow.ToString("yyyy/MM/dd") & vbTab & wkComp & vbTab & wkFolderNameS & vbTab & wkFileNum & vbTab & wkSizeD & vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & "1"
                                                        wkMsg = " フォルダ名     " & basComm.pAddRightSpace(wkFolderNameS, 20) & " ファイル数:" & basComm.pAddLeftSpace(wkFileNum.ToString("#,##0"), 10) & " ファイルサイズ:" & basComm.pAddLeftSpace(wkSizeD.ToString("#,##0"), 10) & "   開始." & Format(Now, "HH:mm:ss")
                                                    End If
                                                    wkSW.WriteLine(wkBuff)
                                                    PutLog(wkMsg, infSetting.bolPutLogFile)
                                                Else
                                                    ' Listing mode writes one row per file passing the
                                                    ' extension filter; wkFileNumExt and wkFileNumExtAll
                                                    ' count matches only when EXT: is set.
                                                    For Each wkInfFile As System.IO.FileInfo In wkEnumFile_all
                                                        wkFlg = False
                                                        ' Converts the FileInfo from the enumeration into
                                                        ' the pinfFile that PutLineFormatString expects.
                                                        infF = SetFileInfo(wkInfFile)
                                                        If wkParaExtLast = -1 Then
                                                            '拡張指定無し
                                                            wkFlg = True
                                                        Else
                                                            For wkA = 0 To wkParaExtLast
                                                                If infF.Extend.ToLower = wkParaExtend_L(wkA) Then
                                                                    wkFlg = True
                                                                    wkFileNumExt += 1
                                                                    wkFileNumExtAll += 1
                                                                    Exit For
                                                                End If
                                                            Next wkA
                                                        End If
                                                        If wkFlg = True Then
                                                            wkBuff = PutLineFormatString(wkComp, strDriveList(wkDrive), infF)
                                                            wkSW.WriteLine(wkBuff)
                                                        End If
                                                    Next wkInfFile
                                                End If
                                            End If
                                        Catch ex As Exception
                                            ' A failure reading one folder's files is logged as
                                            ' 'Error All' and the loop moves on to the next folder
                                            ' in wkEnumFolder_L.
                                            wkMsg = " Error All:" & ex.Message
                                            PutLog(wkMsg, infSetting.bolPutLogFile)
                                        End Try
                                    Next wkFolderNameL
                                Catch ex As Exception
                                    ' A failure while walking the folders below one subfolder is
                                    ' logged as 'Error Sub'; folders already handled keep their
                                    ' counts and the next wkFolderNameS is taken.
                                    wkMsg = " Error Sub:" & ex.Message
                                    PutLog(wkMsg, infSetting.bolPutLogFile)
                                End Try
                            Next wkFolderNameS
                        Catch ex As Exception
                            ' 'Error Top' covers a failure listing the direct subfolders of the
                            ' top folder; the rest of that top folder is skipped, but the counts
                            ' gathered so far are still rolled up below.
                            wkMsg = " Error Top:" & ex.Message
                            PutLog(wkMsg, infSetting.bolPutLogFile)
                        End Try

                        ' Folder totals roll up: wkFileNum into the drive and overall counts,
                        ' wkSizeD into the drive size. A per-folder extension line is logged only
                        ' when matches were found.
                        wkDriveNumTotal = wkDriveNumTotal + wkFileNum
                        wkFileNumAll = wkFileNumAll + wkFileNum
                        If wkFileNumExt > 0 Then
                            wkMsg = "   -拡張子指定  " & basComm.pAddRightSpace(wkFolderName, 20) & " ファイル数:" & basComm.pAddLeftSpace(wkFileNumExt.ToString("#,##0"), 10)
                            PutLog(wkMsg, infSetting.bolPutLogFile)
                        End If
                        wkSizeF = wkSizeF + wkSizeD
                    Next wkFolderName
                Catch ex As Exception
                    ' 'Error' means the list of top-level folders itself failed part-way; the
                    ' drive summary below is still logged with what was counted.
                    wkMsg = " Error:" & ex.Message
                    PutLog(wkMsg, infSetting.bolPutLogFile)
                End Try
                ' The drive summary includes the size only with /SIZE, although sizes are gathered
                ' into wkSizeF in /TOPCOUNT mode either way.
                If bolSize = False Then
                    wkMsg = "ドライブ名 :" & strDriveList(wkDrive) & " ファイル数:" & wkDriveNumTotal.ToString("#,##0")
                Else
                    wkMsg = "ドライブ名 :" & strDriveList(wkDrive) & " ファイル数:" & wkDriveNumTotal.ToString("#,##0") & " ファイルサイズ:" & wkSizeF.ToString("#,##0")
                End If
                PutLog(wkMsg, infSetting.bolPutLogFile)
                If wkFileNumExtAll > 0 Then
                    wkMsg = "-拡張子指定:" & strDriveList(wkDrive) & " ファイル数:" & wkFileNumExtAll.ToString("#,##0")
                    PutLog(wkMsg, infSetting.bolPutLogFile)
                End If

                ' The drive size joins the grand total before the next drive resets wkSizeF.
                wkSizeFT = wkSizeFT + wkSizeF
                PutLog("---------------------------------------------------------------", infSetting.bolPutLogFile)

            Next wkDrive


            ' wkFileNumAll is the root files plus every top folder's total, over all drives.
            If bolSize = False Then
                wkMsg = "総ファイル数:" & wkFileNumAll.ToString("#,##0")
            Else
                wkMsg = "総ファイル数:" & wkFileNumAll.ToString("#,##0") & "総ファイルサイズ:" & wkSizeFT.ToString("#,##0")
            End If
            PutLog(wkMsg, infSetting.bolPutLogFile)
            ' Closing flushes the buffered rows; until this point the file may be incomplete on
            ' disk.
            wkSW.Close()

        Catch ex As Exception
            ' Any other failure closes the writer if it was opened and logs the message; rows
            ' already written stay in the file.
            If wkSW IsNot Nothing Then wkSW.Close()
            wkMsg = "StartFileListCSVEnum.でエラーがありました."
            wkMsg = wkMsg & vbCrLf & "ERROR:" & ex.Message
            PutLog(wkMsg, infSetting.bolPutLogFile)
        End Try
    End Sub

    ''' <summary>
    ''' Thin wrapper passing the FileInfo straight to pGetFileInfo with True as the second argument.
    ''' </summary>
    Private Function SetFileInfo(ByVal objF As System.IO.FileInfo) As basFile.pinfFile

        Return basFile.pGetFileInfo(objF, True)

    End Function
    ''' <summary>
    ''' フォルダ名（除外を含める）からファイル一覧を作成する
    '''     事前チェックは行わない
    ''' </summary>
    ''' <param name="strDriveList">調査ドライブ名（配列）</param>
    ''' <param name="strParaXD">除外フォルダ名（配列）</param>
    ''' <remarks></remarks>
    Private Sub StartFileListCSVEnumXD(ByVal infSetting As minfSetting, ByVal strDriveList() As String, _
        ByVal strParaXD As String, ByVal bolSize As Boolean)
        ' Writes count rows only. For each top-level folder not excluded, one row per direct
        ' subfolder with the recursive file count below it, then one row for the top folder with
        ' their sum. Loop variables are Doubles; Option Strict Off lets them index arrays through
        ' implicit conversion to Integer.
        Dim wkDrive As Double = 0
        Dim wkFlder As Double = 0
        Dim wkA As Double = 0
        Dim wkPath As String = basFile.pAdd_PathFileNet(basFile.pGetAppPath, "csv")
        Dim wkFilePutCSV As String = ""
        Dim wkBuff As String = ""
        Dim wkMsg As String = ""
        Dim wkSW As System.IO.StreamWriter = Nothing


        Dim wkFName() As String = Nothing

        Dim infF As New basFile.pinfFile
        Dim wkEnumFolder, wkEnumFolderDup As IEnumerable(Of String)

        Dim wkComp As String = basComm.pGetComputerName
        Dim wkFileNum As Double = 0
        Dim wkDriveNum As Double = 0
        Dim wkDriveNumTotal As Double = 0

        Dim wkFileNumAll As Double = 0

        Dim wkFolderName As String = ""
        Dim wkFolderNameDup As String = ""
        Dim wkExceptParaLast As Integer = -1
        Dim wkSizeD As Double = 0
        Dim wkSizeFT As Double = 0
        Dim wkSizeF As Double = 0
        Dim wkSizeAll As Double = 0
        Dim wkParaExcept_L() As String = Nothing

        Dim wkExcept As Boolean = False
        Dim wkFolderNum As Integer = 0

        Dim wkNow As DateTime = Now
        Dim wkFInfo As System.IO.FileInfo = Nothing
        Dim wkTimeAdd As String = ""

        '-------------------------------------------------
        ' ファイル名作成
        '-------------------------------------------------

        If infSetting.strFilePutCSV.Length > 0 Then
            ' Output name is the FILE: path, or '<computer>_filelist.csv' in the csv folder with
            ' '_yyyyMMdd' when the date setting is on; the time setting plays no part here.
            wkFilePutCSV = infSetting.strFilePutCSV
        Else
            If infSetting.bolFileDateAdd = False Then
                wkFilePutCSV = basComm.pGetComputerName & "_filelist.csv"
            Else
                wkFilePutCSV = basComm.pGetComputerName & "_filelist_" & Format(Now, "yyyyMMdd") & ".csv"
            End If
            basFile.pCreateFolder(wkPath)
            wkFilePutCSV = basFile.pAdd_PathFileNet(wkPath, wkFilePutCSV)
        End If
        ' Same replace-or-abort rule as the listing scanner: an existing target is deleted, and
        ' the method gives up before writing if it survives.
        basComm.pRetVal = basFile.pChk_File(wkFilePutCSV)
        If basComm.pRetVal = basComm.eRetCode.failed Then
        Else
            '出力ファイル名に同名のファイルが存在している場合は削除
            basFile.pFileDelete(wkFilePutCSV, "")
            basComm.pRetVal = basFile.pChk_File(wkFilePutCSV)
            If basComm.pRetVal = basComm.eRetCode.failed Then
            Else
                'ファイル存在している場合はエラー通知終了
                wkMsg = "出力先ファイルが使用中です." & vbCrLf & wkFilePutCSV
                PutLog(wkMsg, infSetting.bolPutLogFile)
                Exit Sub
            End If
        End If


        wkMsg = "出力先:" & wkFilePutCSV
        PutLog(wkMsg, infSetting.bolPutLogFile)


        '-------------------------------------------------
        ' 除外フォルダ名チェック用に配列作成
        '-------------------------------------------------

        If strParaXD.Length = 0 Then

        Else
            ' XD: tokens are split on backslash and uppercased, and paths are uppercased before
            ' IndexOf, so matching ignores case and works by substring: 'temp' excludes 'C:\Temp'
            ' and also 'C:\MyTemplates'.
            If strParaXD.IndexOf("\") = -1 Then
                ReDim wkParaExcept_L(0)
                wkParaExcept_L(0) = strParaXD.ToUpper
                wkExceptParaLast = 0
            Else
                wkParaExcept_L = strParaXD.Split("\")
                wkExceptParaLast = wkParaExcept_L.Count - 1
                ' wkDrive serves as the counter here; the drive loop below starts it again from 0.
                For wkDrive = 0 To wkExceptParaLast
                    wkParaExcept_L(wkDrive) = wkParaExcept_L(wkDrive).ToUpper
                Next wkDrive
            End If
        End If


        '-------------------------------------------------
        ' 3軸（フォルダ）のループ
        '-------------------------------------------------

        wkSizeF = 0

        Try
            'ファイルオープン
            wkSW = New System.IO.StreamWriter(wkFilePutCSV, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            ' Output here is Shift-JIS, and only the /SIZE flag changes the header.
            If bolSize = False Then
                wkBuff = "調査日" & vbTab & "コンピュータ名" & vbTab & "ドライブ名" & vbTab & "ファイル数" & vbTab & "日時" & vbTab & "トップフォルダフラグ"
            Else
                wkBuff = "調査日" & vbTab & "コンピュータ名" & vbTab & "ドライブ名" & vbTab & "ファイル数" & vbTab & "ファイルサイズ" & vbTab & "日時" & vbTab & "トップフォルダフラグ"
            End If
            wkSW.WriteLine(wkBuff)
            '-------------------------------------------------
            ' 2軸（ドライブ）ループ
            '-------------------------------------------------
            For wkDrive = 0 To strDriveList.Length - 1
                ' wkFileNumAll and wkSizeFT restart per drive, while wkDriveNum and wkSizeAll
                ' collect the grand totals.
                wkFileNumAll = 0
                wkDriveNumTotal = 0
                wkSizeFT = 0
                wkMsg = "ドライブ名:" & strDriveList(wkDrive)
                PutLog(wkMsg, infSetting.bolPutLogFile)

                'ドライブ直下の一覧を作成

                wkEnumFolder = _
                    IO.Directory.GetDirectories(strDriveList(wkDrive) & ":\", _
                    "*", System.IO.SearchOption.TopDirectoryOnly)

                Try
                    ' Each top-level folder is first tested against every XD token; a match is
                    ' logged as excluded and no row is written for it.
                    For Each wkFolderName In wkEnumFolder
                        wkFileNumAll = 0
                        wkSizeF = 0
                        wkExcept = False

                        'サブ除外フォルダの場合、処理を行わない
                        If wkExceptParaLast = -1 Then
                            'Execpt無し
                            wkExcept = False
                        Else
                            'ParaExcept(0～wkParaLast)
                            '                                       サブサブフォルダに含まれない場合にのみ処理
                            For wkA = 0 To wkExceptParaLast
                                If wkFolderName.ToUpper.IndexOf(wkParaExcept_L(wkA)) > -1 Then
                                    wkExcept = True
                                    Exit For
                                End If
                            Next wkA
                        End If

                        Try
                            If wkExcept = True Then
                                wkFileNum = 0
                                wkMsg = " 除外フォルダ名 " & basComm.pAddRightSpace(wkFolderName, 20)
                                PutLog(wkMsg, infSetting.bolPutLogFile)
                            Else
                                wkEnumFolderDup = _
                                    IO.Directory.EnumerateDirectories(wkFolderName, _
                                    "*", System.IO.SearchOption.TopDirectoryOnly)
                                ' Each direct subfolder gets its own counters and its own
                                ' exclusion test. An excluded subfolder still gets a row, with
                                ' count 0 and size 0.
                                For Each wkFolderNameDup In wkEnumFolderDup
                                    wkFileNum = 0
                                    wkSizeD = 0
                                    wkFolderNum = 0
                                    wkExcept = False
                                    If wkExceptParaLast = -1 Then
                                        'Except(0)

                                        wkExcept = False
                                    Else
                                        For wkA = 0 To wkExceptParaLast
                                            If wkFolderNameDup.ToUpper.IndexOf(wkParaExcept_L(wkA)) > -1 Then
                                                wkExcept = True
                                                Exit For
                                            End If
                                        Next wkA
                                    End If
                                    If wkExcept = True Then
                                        wkFileNum = 0
                                    Else

                                        Dim wkInfFolderDup As IEnumerable(Of String)
                                        ' EnumerateFiles with AllDirectories covers every file
                                        ' beneath the subfolder. If any folder inside cannot be
                                        ' read, Count throws and the empty Catch leaves the count
                                        ' at 0 for the whole subfolder.
                                        Try
                                            wkInfFolderDup = IO.Directory.EnumerateFiles(wkFolderNameDup, _
                                                "*", System.IO.SearchOption.AllDirectories)

                                            wkFileNum = wkInfFolderDup.Count
                                            ' Sizes are read file by file through
                                            ' ElementAtOrDefault, which walks the enumeration from
                                            ' its start on each call; a file that cannot be read
                                            ' is left out of the size only.
                                            If bolSize = True Then
                                                For wkA = 0 To wkInfFolderDup.Count - 1
                                                    Try
                                                        wkFInfo = New System.IO.FileInfo(wkInfFolderDup.ElementAtOrDefault(wkA))
                                                        wkSizeD = wkSizeD + wkFInfo.Length
                                                    Catch ex As Exception

                                                    End Try
                                                Next wkA
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    'ファイル作成数量のカウントをサブサフォルダにあわせる
                                    If bolSize = False Then
                                        ' Subfolder row: column 4 is this subfolder's own
                                        ' recursive count and the last column is wkFolderNum, 0
                                        ' here.
                                        wkBuff = wkNow.ToString("yyyy/MM/dd") & vbTab & wkComp & vbTab & wkFolderNameDup & vbTab & wkFileNum & vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & wkFolderNum.ToString
                                    Else
                                        wkBuff = wkNow.ToString("yyyy/MM/dd") & vbTab & wkComp & vbTab & wkFolderNameDup & vbTab & wkFileNum & vbTab & wkSizeD & vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & wkFolderNum.ToString
                                    End If
                                    wkSW.WriteLine(wkBuff)
                                    ' Subfolder counts and sizes sum into the top folder total,
                                    ' e.g. subfolders with 3 and 5 files give a top row of 8.
                                    wkFileNumAll = wkFileNumAll + wkFileNum
                                    wkSizeF = wkSizeF + wkSizeD
                                Next wkFolderNameDup

                                wkMsg = " フォルダ名     " & basComm.pAddRightSpace(wkFolderName, 20) & " ファイル数:" & basComm.pAddLeftSpace(wkFileNumAll.ToString("#,##0"), 10) & "   開始." & Format(Now, "HH:mm:ss")
                                PutLog(wkMsg, infSetting.bolPutLogFile)


                                ' Flag 1 marks the top-folder row, written after all of its
                                ' subfolder rows.
                                wkFolderNum = 1
                                'トップフォルダ用レコードを作成
                                If bolSize = False Then
                                    wkBuff = wkNow.ToString("yyyy/MM/dd") & vbTab & wkComp & vbTab & wkFolderName & vbTab & wkFileNumAll & vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & wkFolderNum.ToString
                                Else
                                    wkBuff = wkNow.ToString("yyyy/MM/dd") & vbTab & wkComp & vbTab & wkFolderName & vbTab & wkFileNumAll & vbTab & wkSizeF & vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & wkFolderNum.ToString
                                End If
                                wkSW.WriteLine(wkBuff)

                            End If
                        Catch ex As Exception
                            wkMsg = " フォルダ名     " & basComm.pAddRightSpace(wkFolderName, 20) & " 処理エラー:" & ex.Message
                        End Try

                        ' The top folder's totals roll into the drive totals, which reset only at
                        ' the next drive.
                        wkDriveNumTotal = wkDriveNumTotal + wkFileNumAll
                        wkSizeFT = wkSizeFT + wkSizeF
                    Next wkFolderName
                Catch ex As Exception
                    wkMsg = " フォルダ名     " & basComm.pAddRightSpace(wkFolderName, 20) & " 処理エラー:" & ex.Message
                End Try
                If bolSize = False Then
                    wkMsg = "ドライブ名 :" & strDriveList(wkDrive) & " ファイル数:" & wkDriveNumTotal.ToString("#,##0")
                Else
                    wkMsg = "ドライブ名 :" & strDriveList(wkDrive) & " ファイル数:" & wkDriveNumTotal.ToString("#,##0") & " ファイルサイズ:" & wkSizeFT.ToString("#,##0")
                End If
                PutLog(wkMsg, infSetting.bolPutLogFile)
                ' Drive totals feed the grand totals printed after the last drive.
                wkDriveNum = wkDriveNum + wkDriveNumTotal
                wkSizeAll = wkSizeAll + wkSizeFT
            Next wkDrive
            If bolSize = False Then
                wkMsg = "総ファイル数:" & wkDriveNum.ToString("#,##0")
            Else
                wkMsg = "総ファイル数:" & wkDriveNum.ToString("#,##0") & " 総ファイルサイズ:" & wkSizeAll.ToString("#,##0")
            End If
            PutLog(wkMsg, infSetting.bolPutLogFile)
            wkSW.Close()

        Catch ex As Exception
            If wkSW IsNot Nothing Then wkSW.Close()
            wkMsg = "StartFileListCSVEnumXD.でエラーがありました."
            wkMsg = wkMsg & vbCrLf & "ERROR:" & ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' 詳細なファイル一覧を作成
    ''' 基本文字列を作成
    ''' </summary>
    ''' <param name="strCompName">コンピュータ名</param>
    ''' <param name="strDrive">ドライブ名</param>
    ''' <param name="infF">ファイル情報</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PutLineFormatString(ByVal strCompName As String, ByVal strDrive As String, _
        ByVal infF As basFile.pinfFile) As String

        ' Builds one listing row in the column order of the listing header: computer, drive, full
        ' path, name, folder, FolderTop, extension, size, three timestamps, attribute text and
        ' read-only flag, separated by tabs.
        Dim wkBuff As String = ""

        wkBuff = strCompName
        wkBuff = wkBuff & vbTab & strDrive
        wkBuff = wkBuff & vbTab & infF.FullName
        wkBuff = wkBuff & vbTab & infF.Name
        ' The folder column is derived from the full path through pGetFilePathName2PathNameNet
        ' rather than taken from infF.
        wkBuff = wkBuff & vbTab & basFile.pGetFilePathName2PathNameNet(infF.FullName)
        wkBuff = wkBuff & vbTab & infF.FolderTop
        wkBuff = wkBuff & vbTab & infF.Extend
        wkBuff = wkBuff & vbTab & infF.Size.ToString
        ' The three dates use the same 'yyyy/MM/dd HH:mm:ss' format as the count rows' time
        ' column.
        wkBuff = wkBuff & vbTab & Format(infF.DateCreate, "yyyy/MM/dd HH:mm:ss")
        wkBuff = wkBuff & vbTab & Format(infF.DateWrite, "yyyy/MM/dd HH:mm:ss")
        wkBuff = wkBuff & vbTab & Format(infF.DateAccess, "yyyy/MM/dd HH:mm:ss")

        '      チェック対象ファイル属性
        '         System.IO.FileAttributes.Archive        32      Null
        '         System.IO.FileAttributes.Compressed   2048      Ntfs
        '         System.IO.FileAttributes.Device         64
        '         System.IO.FileAttributes.Directory      16      Null
        '         System.IO.FileAttributes.Encrypted   16384      Ntfs
        '         System.IO.FileAttributes.Hidden          2
        '         System.IO.FileAttributes.IntegrityStream   32768      この属性に一致する場合、Windows 8、Windows Server 2012 以降で、ReFS ファイル システムを使用しているドライブ上で利用できる
        '         System.IO.FileAttributes.Normal         128      FileAttributes に設定された他の値が存在していない場合
        '         System.IO.FileAttributes.NoScrubData   131072      この属性に一致する場合、Windows 8、Windows Server 2012 以降で、ReFS ファイル システムを使用しているドライブ上で利用できる
        '         System.IO.FileAttributes.NotContentIndexed   8192      ファイルのインデックスをコンテンツのインデックス作成サービスによって作成することが必要ではない場合
        '         System.IO.FileAttributes.Offline        4096
        '         System.IO.FileAttributes.ReadOnly          1      Null
        '         System.IO.FileAttributes.ReparsePoint   1024      NTFS リパース ポイント
        '         System.IO.FileAttributes.SparseFile      512      Ntfs
        '         System.IO.FileAttributes.System            4      Null
        '         System.IO.FileAttributes.Temporary       256      Null
        '-------------------------------------------------
        ' ファイル属性
        '-------------------------------------------------
        Select Case infF.Attributes
            ' Each Case tests the whole attribute value for equality, so only a file with exactly
            ' one flag gets that flag's label. Archive alone gives 'Archive:' followed by the
            ' value; Archive together with ReadOnly matches no Case and gives 'Other:' with the
            ' value.
            Case System.IO.FileAttributes.Archive
                wkBuff = wkBuff & vbTab & "Archive:" & infF.Attributes
            Case System.IO.FileAttributes.Compressed
                wkBuff = wkBuff & vbTab & "Compressed:" & infF.Attributes
            Case System.IO.FileAttributes.Device
                wkBuff = wkBuff & vbTab & "Device:" & infF.Attributes
            Case System.IO.FileAttributes.Directory
                wkBuff = wkBuff & vbTab & "Directory:" & infF.Attributes
            Case System.IO.FileAttributes.Encrypted
                wkBuff = wkBuff & vbTab & "Encrypted:" & infF.Attributes
            Case System.IO.FileAttributes.Hidden
                wkBuff = wkBuff & vbTab & "Hidden:" & infF.Attributes
            Case System.IO.FileAttributes.IntegrityStream
                wkBuff = wkBuff & vbTab & "IntegrityStream:" & infF.Attributes
            Case System.IO.FileAttributes.Normal
                wkBuff = wkBuff & vbTab & "Normal:" & infF.Attributes
            Case System.IO.FileAttributes.NoScrubData
                wkBuff = wkBuff & vbTab & "NoScrubData:" & infF.Attributes
            Case System.IO.FileAttributes.NotContentIndexed
                wkBuff = wkBuff & vbTab & "NotContentIndexed:" & infF.Attributes
            Case System.IO.FileAttributes.Offline
                wkBuff = wkBuff & vbTab & "Offline:" & infF.Attributes
            Case System.IO.FileAttributes.ReadOnly
                wkBuff = wkBuff & vbTab & "ReadOnly:" & infF.Attributes
            Case System.IO.FileAttributes.ReparsePoint
                wkBuff = wkBuff & vbTab & "ReparsePoint:" & infF.Attributes
            Case System.IO.FileAttributes.SparseFile
                wkBuff = wkBuff & vbTab & "SparseFile:" & infF.Attributes
            Case System.IO.FileAttributes.System
                wkBuff = wkBuff & vbTab & "System:" & infF.Attributes
            Case System.IO.FileAttributes.Temporary
                wkBuff = wkBuff & vbTab & "Temporary:" & infF.Attributes
            Case Else
                wkBuff = wkBuff & vbTab & "Other:" & infF.Attributes

        End Select
        ' Read-only is reported separately because the attribute column names only a single flag.
        wkBuff = wkBuff & vbTab & infF.IsReadOnly.ToString
        Return wkBuff
    End Function

    ''' <summary>
    '''  LOGフォルダ内のファイルを削除
    '''   ファイル名は、logFileListCSV_yyyymmdd-********.txt
    '''     ＊基本的に１日１件
    '''     そのため、ファイルオープンは行わない
    ''' </summary>
    ''' <param name="infSetting">ログ設定情報</param>
    ''' <param name="strPath">ログファイルが保存されているフォルダ名</param>
    ''' <remarks>最後に保存されたファイルは必ず残す</remarks>
    Private Sub DeleteLogFile(ByVal infSetting As minfSetting, ByVal strPath As String)

        ' Cutoff as a yyyyMMdd number: with intDeleteNum 31 it is the date 31 days before now, and
        ' a log whose date part is smaller is deleted. Comparing the digits as numbers works
        ' because yyyyMMdd orders the same way as the dates.
        Dim wkFileDelDate As Long = CLng(Format(DateAdd(DateInterval.Day, _
            (infSetting.intDeleteNum) * -1, Now), "yyyyMMdd"))
        Dim wkPath() As String = Nothing
        Dim wkPath_L As String = ""
        Dim wkPos As Integer = 0
        Dim wkA As Integer = 0
        Dim wkStr() As String = Nothing
        Dim wkLast As Integer = -1
        Dim wkMsg As String = ""

        ' wkStr starts with one empty slot; it is read only when wkLast shows at least one path
        ' was stored.
        ReDim wkStr(0)

        Try
            ' Lowercased once so the current-log check below ignores case.
            infSetting.strFileLog = infSetting.strFileLog.ToLower

            ' Only .txt files directly in the log folder are candidates.
            wkPath = IO.Directory.GetFiles(strPath, "*.txt", System.IO.SearchOption.TopDirectoryOnly)

            If wkPath.Length = 0 Then
                '2013/08/15 ここを修正するとインストール等の影響範囲が大きくなるため修正は行わず
            Else
                For wkA = 0 To wkPath.Length - 1

                    wkPath_L = wkPath(wkA).ToLower

                    ' The log in use for this run is skipped by full-path comparison.
                    If wkPath_L = infSetting.strFileLog Then
                        Continue For
                    End If

                    ' Name without folder, then the computer-specific header removed, leaving
                    ' 'yyyyMMdd-HHmmss.txt' for this computer's logs. Files of another computer
                    ' keep their header, so the text before the first '-' is usually longer than 8
                    ' characters and they are left alone.
                    wkPath_L = basFile.pGetFilePathName2FileNameNet(wkPath_L)

                    wkPath_L = wkPath_L.Replace(mFILE_LOG_HEADER.ToLower, "")
                    wkPos = wkPath_L.IndexOf("-")

                    If wkPos > -1 Then
                        wkPath_L = wkPath_L.Substring(0, wkPos)
                        If wkPath_L.Length = 8 Then

                            ' The 8 characters are turned into a number by pIn2Number and compared
                            ' with the cutoff; paths that qualify are collected first and deleted
                            ' after the scan.
                            If basComm.pIn2Number(wkPath_L) < wkFileDelDate Then
                                wkLast = wkLast + 1
                                ReDim Preserve wkStr(wkLast)
                                wkStr(wkLast) = wkPath(wkA)
                            End If
                        End If
                    End If

                Next wkA
            End If

        Catch ex As Exception

        End Try

        ' An exception while listing stops gathering, but paths already collected are still
        ' deleted here.
        If wkLast = -1 Then
            wkMsg = "過去ログ.該当なし"
            PutLog(wkMsg, infSetting.bolPutLogFile)

        Else
            ' wkStr holds exactly wkLast + 1 entries here, so this loop covers all of them; each
            ' deleted name goes into one summary message.
            For wkA = 0 To wkStr.Length - 1
                basFile.pFileDelete(wkStr(wkA), "")

                If wkA = 0 Then
                    wkMsg = basFile.pGetFilePathName2FileNameNet(wkStr(wkA))
                Else
                    wkMsg = wkMsg & vbCrLf & basFile.pGetFilePathName2FileNameNet(wkStr(wkA))
                End If
            Next wkA
            wkMsg = "過去ログ." & (wkLast + 1).ToString & "件" & vbCrLf & wkMsg
            PutLog(wkMsg, infSetting.bolPutLogFile)
        End If
    End Sub

    ''' <summary>
    ''' INIファイル作成
    ''' </summary>
    ''' <param name="strFileINI">INIファイル名</param>
    ''' <param name="bolDefault">初期設定ファイルの作成.True</param>
    ''' <param name="infSetting">infSettingの値はbolDefault=Falseの時有効</param>
    ''' <remarks></remarks>
    Private Sub CreateIniSettingFile(ByVal strFileINI As String, _
        ByVal bolDefault As Boolean, _
        ByVal infSetting As minfSetting)

        ' Writes the five settings as 'key:value' lines, each preceded by a '#' help line,
        ' overwriting the file. bolDefault True writes logging off, date off, time off, enumerate
        ' off and 31 days; otherwise the values in infSetting are copied.
        Dim wkSW As System.IO.StreamWriter

        Dim wkFileLogOut As Boolean = False
        Dim infInput As New minfSetting
        Dim wkNumD As Integer = 31
        Dim wkFileDate As Boolean = False

        Try
            wkSW = New System.IO.StreamWriter(strFileINI, False, _
                System.Text.Encoding.GetEncoding("Shift-JIS"))
        Catch ex As Exception
            ' An INI that cannot be written is left as it is, and the run goes on without it.
            Exit Sub
        End Try
        If bolDefault = True Then
            infInput.bolPutLogFile = False
            infInput.bolFileDateAdd = False
            infInput.bolGetEnum = False
            infInput.intDeleteNum = 31
        Else
            infInput.bolPutLogFile = infSetting.bolPutLogFile
            infInput.bolFileDateAdd = infSetting.bolFileDateAdd
            infInput.bolFileTimeAdd = infSetting.bolFileTimeAdd
            infInput.bolGetEnum = infSetting.bolGetEnum
            infInput.intDeleteNum = infSetting.intDeleteNum
        End If

        Try
            ' Help lines begin with '#' and contain a colon too, but GetAppIniSetting's name part
            ' then starts with '#', so it never equals a key and the line is ignored on reading.
            wkSW.WriteLine("#ログファイルの出力:True=出力する,False=出力しない")
            wkSW.WriteLine(mKEY_LOG_FLG & infInput.bolPutLogFile.ToString)
            wkSW.WriteLine("")
            wkSW.WriteLine("#---------------------------------------------")
            wkSW.WriteLine("#ログファイルの保存期間:n日以前は削除する")
            wkSW.WriteLine(mKEY_LOG_DELETE_NUM & infInput.intDeleteNum.ToString)
            wkSW.WriteLine("")
            wkSW.WriteLine("#---------------------------------------------")
            wkSW.WriteLine("#調査結果ファイルの日付あり:True=日付けを付与,False=日付けなし")
            '2013/04/16 ファイル名に日付の追加
            wkSW.WriteLine(mKEY_FILE_DATE_ADD & infInput.bolFileDateAdd.ToString)
            wkSW.WriteLine("")
            wkSW.WriteLine("#---------------------------------------------")
            '2104/04/21 時間をファイルに付与するか？
            wkSW.WriteLine("#調査結果ファイルの時間あり:True=時間を付与,False=時間なし")
            wkSW.WriteLine(mKEY_FILE_TIME_ADD & infInput.bolFileTimeAdd.ToString)
            wkSW.WriteLine("")
            wkSW.WriteLine("#---------------------------------------------")
            wkSW.WriteLine("#EnumerateFilesを使用する:True=EnumerateFiles関数を利用,False=GetFiles関数を利用")
            wkSW.WriteLine(mKEY_GET_ENUM & infInput.bolGetEnum.ToString)

        Catch ex As Exception

        Finally
            ' Finally closes the writer even when a write fails, releasing the file.
            wkSW.Close()
        End Try

    End Sub

    ''' <summary>
    ''' 設定情報(INIファイル)取得
    ''' </summary>
    ''' <param name="strFileINI">INIファイル名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAppIniSetting(ByVal strFileINI As String) As minfSetting

        ' Reads the INI into a fresh structure and returns it; a missing key, or a file that
        ' cannot be opened, leaves the default for that value.
        Dim wkSR As System.IO.StreamReader
        Dim wkText As String
        Dim wkPos As Integer = 0
        Dim wkNum As Double = 0
        Dim wkName As String
        Dim wkValue As String = ""
        Dim wkNumV As Double = 0
        Dim wkBoo As Boolean = False


        Dim infSetting As New minfSetting

        infSetting.bolPutLogFile = False
        infSetting.bolFileDateAdd = False
        infSetting.bolGetEnum = False
        ' Defaults match the ones CreateIniSettingFile writes for a new file; bolFileTimeAdd keeps
        ' the structure's default False.
        infSetting.intDeleteNum = 31
        infSetting.strFilePutCSV = ""

        Try
            ' Read as Shift-JIS, the same encoding CreateIniSettingFile writes.
            wkSR = New System.IO.StreamReader(strFileINI, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Try

                Do
                    wkText = wkSR.ReadLine

                    ' At end of file ReadLine returns Nothing, and in VB Nothing = "" is True, so
                    ' Continue Do jumps to the Loop While test, which then ends the loop.
                    If wkText = "" Then Continue Do
                    wkPos = InStr(wkText, mKEY_KUGI)
                    If wkPos = 0 Then
                        Continue Do
                    End If
                    ' Split at the first colon with the colon kept in the name, matching the key
                    ' constants: a retention line 'key:31' gives the retention key and '31'.
                    wkName = Mid(wkText, 1, wkPos)
                    wkValue = Mid(wkText, wkPos + 1)

                    ' Only 'true' in any letter case gives True; any other text, including an
                    ' empty value, gives False.
                    If UCase(wkValue) = "TRUE" Then
                        wkBoo = True
                    Else
                        wkBoo = False
                    End If
                    ' The number is computed for every line; Option Strict Off lets the Double go
                    ' into the Integer retention field, with VB's implicit rounding.
                    wkNumV = basComm.pIn2Number(wkValue)
                    Select Case wkName
                        Case mKEY_LOG_FLG
                            infSetting.bolPutLogFile = wkBoo

                        Case mKEY_LOG_DELETE_NUM
                            infSetting.intDeleteNum = wkNumV
                        Case mKEY_FILE_DATE_ADD
                            infSetting.bolFileDateAdd = wkBoo
                        Case mKEY_FILE_TIME_ADD
                            infSetting.bolFileTimeAdd = wkBoo
                        Case mKEY_GET_ENUM
                            infSetting.bolGetEnum = wkBoo
                    End Select
                Loop While wkText IsNot Nothing

            Catch ex As Exception
            End Try
            wkSR.Close()

        Catch ex As Exception
        End Try

        Return infSetting
    End Function

    ''' <summary>
    ''' ログファイルに出力するとともに、コンソールに出力
    ''' </summary>
    ''' <param name="strMsg"></param>
    ''' <param name="bolPutFileLog"></param>
    ''' <remarks></remarks>
    Private Sub PutLog(ByVal strMsg As String, ByVal bolPutFileLog As Boolean)

        ' Writes every line of strMsg to the console, and also to mFILE_LOG when bolPutFileLog is
        ' True, each prefixed with the same timestamp and a tab. The file is opened in append mode
        ' for each call and closed at the end, so no handle stays open between calls.
        Dim wkDate As String = Format(Now, "yyyy/MM/dd HH:mm:ss") & vbTab
        Dim wkMsg() As String = Nothing
        Dim wkSS As Integer = 0
        Dim wkErr As Boolean = False
        Dim wkLog As String = ""
        Dim wkSW As System.IO.StreamWriter = Nothing
        Dim wkLogF As Boolean = False

        If bolPutFileLog = False Then
            'ファイル出力を行わない
        Else
            Try

                'ファイルオープン
                wkSW = New System.IO.StreamWriter(mFILE_LOG, True, _
                    System.Text.Encoding.GetEncoding("Shift-JIS"))
                wkLogF = True
            Catch ex As Exception
                ' If the log cannot be opened, the lines still reach the console.
                System.Console.WriteLine("ログファイル出力準備ができませんでした.")
                System.Console.WriteLine(" ERROR:" & ex.Message)
            End Try
        End If

        ' Split on CR and strip LF, so a message joined with vbCrLf becomes separate timestamped
        ' lines: 'A' & vbCrLf & 'B' gives two lines, timestamp-tab-A and timestamp-tab-B.
        wkMsg = strMsg.Split(ControlChars.Cr)

        'ログ出力
        For wkSS = 0 To wkMsg.Length - 1
            wkLog = wkDate & wkMsg(wkSS).Replace(vbLf, "")
            'コンソール出力
            System.Console.WriteLine(wkLog)

            If wkLogF = True Then
                Try
                    wkSW.WriteLine(wkLog)

                Catch ex As Exception
                    ' Only the first write failure in a call is reported, so a failing file gives
                    ' one notice per call rather than one per line.
                    If wkErr = False Then
                        wkErr = True
                        System.Console.WriteLine("ログファイル出力が失敗しました.")
                        System.Console.WriteLine(" ERROR:" & ex.Message)
                    End If
                End Try
            End If
        Next wkSS

        If wkLogF = True Then
            Try
                wkSW.Close()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' ドライブ名またはデバイス名指定のリストファイル作成
    ''' </summary>
    ''' <param name="infSetting">設定値</param>
    ''' <param name="strDriveList">調査対象デバイス一覧</param>
    ''' <param name="strExtend">調査対象ファイル拡張子</param>
    ''' <param name="bolTopCount">フォルダ内ファイルカウントのみ調査</param>
    ''' <remarks></remarks>
    Private Sub zzzStartFileListCSV(ByVal infSetting As minfSetting, ByVal strDriveList() As String, _
        ByVal strExtend As String, ByVal bolTopCount As Boolean, ByVal bolSize As Boolean)
        ' Listing scanner that uses GetFiles with AllDirectories per top-level folder, getting
        ' each folder's whole file list as one array. The output name gets only the date suffix,
        ' it writes Shift-JIS, and it has no size column and no disk-capacity row.
        Dim wkDrive As Integer = 0
        Dim wkFile As Integer = 0
        Dim wkA As Integer = 0
        Dim wkPath As String = basFile.pAdd_PathFileNet(basFile.pGetAppPath, "csv")
        Dim wkFileCSV As String = ""
        Dim wkBuff As String = ""
        Dim wkMsg As String = ""
        Dim wkSW As System.IO.StreamWriter = Nothing


        Dim wkFName() As String = Nothing

        Dim infF As New basFile.pinfFile
        Dim wkEnumFolder As IEnumerable(Of String) = Nothing

        Dim wkComp As String = basComm.pGetComputerName
        Dim wkFileNumAll As Double = 0
        Dim wkDriveNumTotal As Double = 0
        Dim wkFileNumExt As Double = 0
        Dim wkDriveNum As Double = 0
        Dim wkFileNumExtAll As Double = 0

        Dim wkParaExtend_L() As String = Nothing
        Dim wkParaExtLast As Integer = -1
        Dim wkFlg As Boolean = False

        Dim wkNow As DateTime = Now

        '-------------------------------------------------
        ' ファイル名作成
        '-------------------------------------------------
        If infSetting.strFilePutCSV.Length > 0 Then
            wkFileCSV = infSetting.strFilePutCSV
        Else
            '日付を付与するか判断
            If infSetting.bolFileDateAdd = False Then
                wkFileCSV = basComm.pGetComputerName & "_filelist.csv"
            Else
                wkFileCSV = basComm.pGetComputerName & "_filelist_" & Format(Now, "yyyyMMdd") & ".csv"
            End If
            basFile.pCreateFolder(wkPath)
            wkFileCSV = basFile.pAdd_PathFileNet(wkPath, wkFileCSV)
        End If

        '-------------------------------------------------
        'ファイル出力先が存在している場合、一旦削除
        'ファイルが使用されている場合は処理を終了
        '-------------------------------------------------
        basComm.pRetVal = basFile.pChk_File(wkFileCSV)
        If basComm.pRetVal = basComm.eRetCode.failed Then
        Else
            '出力ファイル名に同名のファイルが存在している場合は削除
            basFile.pFileDelete(wkFileCSV, "")
            basComm.pRetVal = basFile.pChk_File(wkFileCSV)
            If basComm.pRetVal = basComm.eRetCode.failed Then
            Else
                'ファイル存在している場合はエラー通知終了
                wkMsg = "出力先ファイルが使用中です." & vbCrLf & wkFileCSV
                PutLog(wkMsg, infSetting.bolPutLogFile)
                Exit Sub
            End If
        End If

        wkMsg = "出力先:" & wkFileCSV
        PutLog(wkMsg, infSetting.bolPutLogFile)
        Try
            '拡張子チェック用に配列作成
            If strExtend.Length = 0 Then

            Else
                If strExtend.IndexOf("\") = -1 Then
                    ReDim wkParaExtend_L(0)
                    wkParaExtend_L(0) = strExtend.ToLower
                    wkParaExtLast = 0
                Else
                    wkParaExtend_L = strExtend.Split("\")
                    wkParaExtLast = wkParaExtend_L.Count - 1
                    For wkA = 0 To wkParaExtLast
                        wkParaExtend_L(wkA) = wkParaExtend_L(wkA).ToLower
                    Next wkA
                End If
            End If

            '-------------------------------------------------
            ' 2軸（ドライブ）ループ
            '-------------------------------------------------
            'ファイルオープン
            wkSW = New System.IO.StreamWriter(wkFileCSV, False, System.Text.Encoding.GetEncoding("Shift-JIS"))

            If bolTopCount = True Then
                wkBuff = "調査日" & vbTab & "コンピュータ名" & vbTab & "ドライブ名" & vbTab & "ファイル数" & vbTab & "日時" & vbTab & "トップフォルダフラグ"
            Else
                wkBuff = "コンピュータ名" & vbTab & "ドライブ名" & vbTab & "フルファイル名" & vbTab & "ファイル名" & vbTab & "フォルダ名" & vbTab & "フォルダ名_ルート" & vbTab & "拡張子" & vbTab & "ファイルサイズ" & vbTab & "作成日" & vbTab & "変更日" & vbTab & "アクセス日" & vbTab & "ファイル属性" & vbTab & "読み取り専用"
            End If
            wkSW.WriteLine(wkBuff)
            For wkDrive = 0 To strDriveList.Length - 1
                wkFileNumAll = 0
                wkDriveNumTotal = 0
                wkFileNumExtAll = 0
                wkMsg = "ドライブ名:" & strDriveList(wkDrive)
                PutLog(wkMsg, infSetting.bolPutLogFile)

                '-------------------------------------------------
                ' 先にドライブ直下のファイル一覧を作成
                '-------------------------------------------------
                wkFName = IO.Directory.GetFiles(strDriveList(wkDrive) & ":\", "*", System.IO.SearchOption.TopDirectoryOnly)

                Try
                    ' Root files count into wkFileNumAll; their rows are written in listing mode,
                    ' and in /TOPCOUNT mode they give no row.
                    wkFileNumAll = wkFName.Length
                    '-------------------------------------------------
                    ' 4軸（ドライブ直下のファイル一覧）のループ
                    '-------------------------------------------------
                    For wkFile = 0 To wkFName.Length - 1
                        wkFlg = False
                        infF = basFile.pGetFileInfo(wkFName(wkFile), False, True)
                        If wkParaExtLast = -1 Then
                            '拡張子指定無し
                            wkFlg = True
                        Else
                            For wkA = 0 To wkParaExtLast
                                If infF.Extend.ToLower = wkParaExtend_L(wkA) Then
                                    wkFlg = True
                                    Exit For
                                End If
                            Next wkA
                        End If
                        If bolTopCount = True Then
                        Else
                            If wkFlg = True Then
                                wkBuff = PutLineFormatString(wkComp, strDriveList(wkDrive), infF)
                                wkSW.WriteLine(wkBuff)
                            End If
                        End If
                    Next wkFile

                Catch ex As Exception

                End Try

                wkEnumFolder = _
                    IO.Directory.EnumerateDirectories(strDriveList(wkDrive) & ":\", _
                    "*", System.IO.SearchOption.TopDirectoryOnly)

                '-------------------------------------------------
                ' 3軸（フォルダ）のループ
                '-------------------------------------------------
                For Each wkFolder As String In wkEnumFolder

                    wkFileNumExt = 0

                    Try
                        ' GetFiles with AllDirectories lists every file under the folder in one
                        ' call; it throws if any folder inside cannot be read, and the empty Catch
                        ' then skips the whole top folder.
                        wkFName = IO.Directory.GetFiles(wkFolder, "*", System.IO.SearchOption.AllDirectories)
                        '-------------------------------------------------
                        ' ５軸（配下のフォルダ内のファイル一覧）のループ
                        '-------------------------------------------------
                        If wkFName.Length = 0 Then
                            wkFileNumAll = 0
                            wkMsg = " フォルダ名     " & basComm.pAddRightSpace(wkFolder, 20) & " ファイル数:" & basComm.pAddLeftSpace(wkFileNumAll.ToString("#,##0"), 10) & "   開始." & Format(Now, "HH:mm:ss")
                            PutLog(wkMsg, infSetting.bolPutLogFile)
                            If bolTopCount = True Then
                                wkBuff = wkNow.ToString("yyyy/MM/dd") & vbTab & wkComp & vbTab & wkFolder & vbTab & wkFileNumAll & vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & "1"
                                wkSW.WriteLine(wkBuff)
                            End If
                        Else
                            wkFileNumAll = wkFName.Length
                            wkMsg = " フォルダ名     " & basComm.pAddRightSpace(wkFolder, 20) & " ファイル数:" & basComm.pAddLeftSpace(wkFileNumAll.ToString("#,##0"), 10) & "   開始." & Format(Now, "HH:mm:ss")
                            PutLog(wkMsg, infSetting.bolPutLogFile)
                            If bolTopCount = True Then
                                wkBuff = wkNow.ToString("yyyy/MM/dd") & vbTab & wkComp & vbTab & wkFolder & vbTab & wkFileNumAll & vbTab & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbTab & "1"
                                wkSW.WriteLine(wkBuff)
                            Else
                                For wkFile = 0 To wkFName.Length - 1
                                    wkFlg = False
                                    '--------------------------------
                                    'ファイル情報作成
                                    '--------------------------------
                                    infF = basFile.pGetFileInfo(wkFName(wkFile), False, True)
                                    If wkParaExtLast = -1 Then
                                        '拡張指定無し
                                        wkFlg = True
                                    Else
                                        For wkA = 0 To wkParaExtLast
                                            If infF.Extend.ToLower = wkParaExtend_L(wkA) Then
                                                wkFlg = True
                                                wkFileNumExt += 1
                                                wkFileNumExtAll += 1
                                                Exit For
                                            End If
                                        Next wkA
                                    End If
                                    If wkFlg = True Then
                                        wkBuff = PutLineFormatString(wkComp, strDriveList(wkDrive), infF)
                                        wkSW.WriteLine(wkBuff)
                                    End If
                                Next wkFile
                            End If
                        End If
                        '-------------------------------------------------
                        ' ５軸（配下のフォルダ内のファイル一覧）のループ・ここまで
                        '-------------------------------------------------
                    Catch ex As Exception

                    End Try
                    ' Folder counts roll into the drive total and into wkDriveNum, the grand total
                    ' printed after the last drive.
                    wkDriveNumTotal = wkDriveNumTotal + wkFileNumAll
                    wkDriveNum = wkDriveNum + wkFileNumAll
                    If wkFileNumExt > 0 Then
                        wkMsg = "   -拡張子指定  " & basComm.pAddRightSpace(wkFolder, 20) & " ファイル数:" & basComm.pAddLeftSpace(wkFileNumExt.ToString("#,##0"), 10) & "   開始." & Format(Now, "HH:mm:ss")
                        PutLog(wkMsg, infSetting.bolPutLogFile)
                    End If
                Next wkFolder

                '-------------------------------------------------
                ' 3軸（フォルダ）のループ・ここまで
                '-------------------------------------------------
                wkMsg = "ドライブ名 :" & strDriveList(wkDrive) & " ファイル数:" & wkDriveNumTotal.ToString("#,##0")
                PutLog(wkMsg, infSetting.bolPutLogFile)
                If wkFileNumExtAll > 0 Then
                    wkMsg = "-拡張子指定:" & strDriveList(wkDrive) & " ファイル数:" & wkFileNumExtAll.ToString("#,##0")
                    PutLog(wkMsg, infSetting.bolPutLogFile)
                End If
            Next wkDrive

            '-------------------------------------------------
            ' 2軸（ドライブ）ループ・ここまで
            '-------------------------------------------------
            wkMsg = "総ファイル数:" & wkDriveNum.ToString("#,##0")
            PutLog(wkMsg, infSetting.bolPutLogFile)
            wkSW.Close()

        Catch ex As Exception
            wkMsg = "StartFileListCSV.でエラーがありました."
            wkMsg = wkMsg & vbCrLf & "ERROR:" & ex.Message
        End Try

    End Sub
End Module
