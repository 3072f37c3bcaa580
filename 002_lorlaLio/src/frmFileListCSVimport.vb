' Imports tab-separated file-list and folder-size exports from a chosen folder into either a local
' Access database beside the program or a SQL Server database, through one OLE DB connection held
' in mDBConn. The Start button checks the folder and then runs ImportFileListCSVToMDB on the UI
' thread. That method connects with MDBConnect, reads each .csv file line by line, sends every
' statement through SetParamCommand, writes a log for each file and ends by refreshing the
' extension master tables. The form stays responsive only through Application.DoEvents calls,
' which also let the Stop button raise mbolStop, the flag the read loop polls. The import folder
' and the SQL Server connection details are kept in two Shift-JIS key:value ini files, which Load
' reads and which closing the form and a successful connection test write.
Option Explicit On
Imports System                          '.NET Frameworkの基本要素とシステム ベース イベント.
Imports System.Data
Imports System.Data.OleDb               'OLE DB NETプロバイダクラス.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Management
Imports System.Windows.Forms
Imports System.ServiceProcess
Imports System.Net

Public Class frmFileListCSVimport
  ''' <summary>
  ''' File name of the local database; pGetMDBFileFull joins it to the program folder, and
  ''' MDBConnect opens it when SQL Server is not selected.
  ''' </summary>
  Private Const mFILE_MDB As String = "repFileListCSV.mdb"

  ''' <summary>
  ''' Connection opened by MDBConnect and used by the import's shared command;
  ''' ImportFileListCSVToMDB closes and disposes it when it finishes.
  ''' </summary>
  Private mDBConn As OleDbConnection
  ''' <summary>
  ''' Becomes True on the first Shown event. Until then ChkSQLServer_CheckedChanged ignores changes,
  ''' so the Checked value restored from the ini during Load does not move focus.
  ''' </summary>
  Private mbolShown As Boolean = False
  Private mbolAutoRun As Boolean = False
  ''' <summary>
  ''' Stop request: CmdStop_Click raises it, the import loop checks it after every line, and
  ''' CmdStart_Click clears it before and after each run.
  ''' </summary>
  Private mbolStop As Boolean = False

  Private pCDATE As String = "'"

  Private Structure minfRow
    Dim strServer As String
    Dim strPerfKey As String
    Dim intCount As Integer

    Dim strTime() As String
    Dim datTime() As DateTime
    Dim dblNum() As Double
    Dim dblMax As Double
    Dim dblTotal As Double
    Dim dblAvg As Double
  End Structure

  ''' <summary>
  ''' Saves the window settings through the shared helper and then the import folder ini, unless
  ''' mbolAutoRun is set.
  ''' </summary>
  Private Sub frmFileListCSVimport_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    If mbolAutoRun Then Exit Sub

    Call pGetSaveFormSetting(eGetSave.eSave, Me, False, False, True, False, False, False, False)
    Call GetSaveFormSetting(eGetSave.eSave)
  End Sub

  Private Sub frmFileListCSVimport_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
    ' Another running process with the same process name counts as an earlier instance, and this
    ' one hides and closes itself before loading any setting.
    Dim AppName As String = Process.GetCurrentProcess.ProcessName

    'すでに起動していると判断する
    If Process.GetProcessesByName(AppName).Length > 1 Then
      'すでに起動していると判断する
      Me.Visible = False
      ' Dispose and Exit Sub follow Close so that nothing below runs on a form that is going away.
      Me.Close()

      Me.Dispose()
      Exit Sub
    End If

    ' Restores the saved window settings first; the remaining controls are then reset before the
    ' two ini files are read at the end.
    Call pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False, False)
    Me.Text = Me.Text & " ver:" & pGetAppVersion()

    Me.lblMessageStatus.Text = ""
    Me.ShowInTaskbar = True

    Me.lblMessageStatus.Text = ""
    Me.objProgressBar.Visible = False
    Me.lblMessage.Visible = False
    Me.PanSQLServer.Enabled = False

    ' The OK and NG connection labels share one position; the connection test shows only one of
    ' them.
    Me.lblConnectOK.Top = Me.lblConnectNG.Top
    Me.lblConnectOK.Left = Me.lblConnectNG.Left

    ' The file list lies exactly over the SQL Server panel and stays hidden until an import lists
    ' its files; the import hides it again at the end.
    Me.LstFile.Visible = False
    Me.LstFile.Top = Me.PanSQLServer.Top
    Me.LstFile.Left = Me.PanSQLServer.Left
    Me.LstFile.Height = Me.PanSQLServer.Height
    Me.LstFile.Width = Me.PanSQLServer.Width

    Me.CmdStop.Visible = False

    Me.AllowDrop = True
    Me.TxtPath.AllowDrop = True

    ' Read last, after the resets above, so values from the ini files take precedence over those
    ' defaults; the SQL Server reader also resets the check box and labels before applying its
    ' file.
    Call GetSaveFormSetting(eGetSave.eGet)
    Call GetSaveFormSettingSQLServer(eGetSave.eGet)
  End Sub

  Private Sub frmFileListCSVimport_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
    If mbolShown = True Then Exit Sub
    mbolShown = True
  End Sub


  Private Sub CmdClose_Click(sender As Object, e As System.EventArgs) Handles CmdClose.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Runs a whole import synchronously: it checks that a folder is entered and exists, asks for
  ''' confirmation, disables the command buttons and shows Stop while ImportFileListCSVToMDB runs,
  ''' then restores the buttons.
  ''' </summary>
  Private Sub CmdStart_Click(sender As Object, e As System.EventArgs) Handles CmdStart.Click
    Dim strMSG As String = ""
    Dim ret As DialogResult = DialogResult.No

    If Me.TxtPath.Text.Length = 0 Then
      strMSG = "ファイルリストの格納フォルダが未設定です."
      MessageBox.Show(Me, strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
      Exit Sub
    End If

    If pChk_Folder(Me.TxtPath.Text) = eRetCode.failed Then
      strMSG = "フォルダが存在しません."
      MessageBox.Show(Me, strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
      Exit Sub
    End If

    strMSG = "取込を開始します."
    ret = MessageBox.Show(Me, strMSG, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
    If ret <> DialogResult.Yes Then Exit Sub

    Call pEnabledCommandBoutton(Me, False, False, True)
    Call pShowMessageLabel(Me, Me.lblMessage, True, "処理中です...")

    Me.CmdStop.Visible = True
    Me.CmdStop.Enabled = True
    ' Cleared before the run so that a Stop pressed during an earlier run does not end this one at
    ' once.
    mbolStop = False

    Call ImportFileListCSVToMDB(Me.TxtPath.Text)

    Me.CmdStop.Visible = False
    Me.CmdStop.Enabled = False
    mbolStop = False

    Call pEnabledCommandBoutton(Me, True, False, True)
    Call pShowMessageLabel(Me, Me.lblMessage, False, "")
  End Sub

  ''' <summary>
  ''' The click arrives during one of the import's DoEvents calls. The handler only raises the flag
  ''' and disables the button so it cannot be pressed twice; the import stops at its next line
  ''' check.
  ''' </summary>
  Private Sub CmdStop_Click(sender As Object, e As EventArgs) Handles CmdStop.Click
    mbolStop = True
    Me.CmdStop.Enabled = False
    Application.DoEvents()
  End Sub

  ''' <summary>
  ''' The folder dialog starts at the current path; an empty result leaves the text box unchanged.
  ''' </summary>
  Private Sub CmdRef_Click(sender As Object, e As System.EventArgs) Handles CmdRef.Click
    Dim strFolder As String = Me.TxtPath.Text

    ' フォルダ選択ダイアログボックス処理
    strFolder = pOpenFolderDialog("フォルダを選択して下さい.", strFolder, False)

    If (strFolder.Length = 0) Then
    Else
      Me.TxtPath.Text = strFolder
    End If

    Me.TxtPath.Focus()
  End Sub

  Private Sub CmdOpen_Click(sender As Object, e As System.EventArgs) Handles CmdOpen.Click
    Dim strFolder As String = Me.TxtPath.Text
    If (strFolder.Length = 0) Then
    Else
      Call pOpenExploer(strFolder)
    End If

    Me.TxtPath.Focus()
  End Sub
  ''' <summary>
  ''' Creates the program's log folder if needed and opens it; the import writes its per-file logs
  ''' to the same folder.
  ''' </summary>
  Private Sub cmdLog_Click(sender As Object, e As System.EventArgs) Handles cmdLog.Click
    Dim strFolder As String = pAdd_PathFile(pGetAppPath(), "log")
    Call pCreateFolder(strFolder)
    Call pOpenExploer(strFolder)

  End Sub
  Private Sub CmdOpenMDB_Click(sender As Object, e As System.EventArgs) Handles CmdOpenMDB.Click
    Dim strFolder As String = pGetMDBFileFull()

    Call pOpenExploer(strFolder)

    Me.TxtPath.Focus()
  End Sub

  ''' <summary>
  ''' Tests the connection with the settings on screen. On success the SQL Server settings,
  ''' including which result label is showing, go to the ini, so the last successful result
  ''' reappears at the next start; a failure saves nothing.
  ''' </summary>
  Private Sub CmdConnectTest_Click(sender As Object, e As System.EventArgs) Handles CmdConnectTest.Click
    Dim strMSG1 As String = ""

    Me.lblConnectOK.Visible = False
    Me.lblConnectNG.Visible = False

    Call pShowMessageLabel(Me, Me.lblMessage, True, "接続中です...")
    Call pEnabledCommandBoutton(Me, False, False, True)

    ' pRetVal is a shared result variable, also written inside MDBConnect; here it receives
    ' MDBConnect's return value.
    pRetVal = MDBConnect(strMSG1)
    If pRetVal = eRetCode.failed Then
      Me.lblConnectOK.Visible = False
      Me.lblConnectNG.Visible = True
    Else
      Me.lblConnectOK.Visible = True
      Me.lblConnectNG.Visible = False
      Call GetSaveFormSettingSQLServer(eGetSave.eSave)
    End If

    Call pShowMessageLabel(Me, Me.lblMessage, False, "接続中です...")
    Call pEnabledCommandBoutton(Me, True, False, True)

  End Sub

  ''' <summary>
  ''' Accepts exactly one dropped item and only if it is a folder. A single file falls through to
  ''' the default message, and more than one item gets the multiple-folders message.
  ''' </summary>
  Private Sub TxtPath_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TxtPath.DragDrop
    Dim aryDName() As String = e.Data.GetData(DataFormats.FileDrop)
    Dim aryAtt As FileAttributes = System.IO.File.GetAttributes("C:\")
    Dim strMSG As String = "ファイルは追加できません."
    Dim intExec As Integer = 0

    Application.DoEvents()
    If aryDName.Length > 1 Then
      '複数はカット
      strMSG = "複数のフォルダは追加できません."
      MessageBox.Show(Me, strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    Else
      ' Directory is a flag bit, so the attributes are masked before comparing; a folder with
      ' other attributes, such as ReadOnly, still passes.
      aryAtt = System.IO.File.GetAttributes(aryDName(0))
      If (aryAtt And FileAttributes.Directory) = FileAttributes.Directory Then
        Me.TxtPath.Text = aryDName(0)
        intExec = 1
      End If

      If intExec = 0 Then
        MessageBox.Show(Me, strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
      End If
    End If

    Application.DoEvents()
  End Sub

  ''' <summary>
  ''' Effect is set to Copy only for file drops, so other data is not accepted and DragDrop only
  ''' receives FileDrop data.
  ''' </summary>
  Private Sub TxtPath_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TxtPath.DragEnter
    'ドラッグされているデータがファイル形式かを調べる
    If e.Data.GetDataPresent(DataFormats.FileDrop) = False Then
      'ファイル以外の場合ドロップ出来ないようにする
      Exit Sub
    End If

    e.Effect = DragDropEffects.Copy
  End Sub

  ''' <summary>
  ''' The SQL Server panel is enabled together with the check box. Turning the box on focuses the
  ''' address box and proposes the default database name if none is entered.
  ''' </summary>
  Private Sub ChkSQLServer_CheckedChanged(sender As Object, e As System.EventArgs) Handles ChkSQLServer.CheckedChanged
    If mbolShown = False Then Exit Sub
    Me.PanSQLServer.Enabled = Me.ChkSQLServer.Checked

    If Me.ChkSQLServer.Checked Then
      Me.TxtIP.Focus()
      If Me.TxtDataBase.Text.Length = 0 Then Me.TxtDataBase.Text = "repFileListCSV"
    End If
  End Sub

  ''' <summary>
  ''' Reads or writes the import folder in an ini file in the settings folder, named after the
  ''' executable and this form. The format is a three-line header followed by KEY:value lines;
  ''' FOLDER_NAME is the only key read back, and all other lines are ignored.
  ''' </summary>
  Private Sub GetSaveFormSetting(ByVal bolGet As eGetSave)
    Dim strPATH As String = pGetPath2NasubyAppSettingExeRoute()
    Dim FileName As String

    Dim pos As Integer = 0

    Dim strData As String
    Dim dblDataNum As Double = 0
    Dim strID As String
    Dim strVal As String = ""
    Dim bolChk As Boolean = False

    FileName = pAdd_PathFile(strPATH, pGetApp2RouteExecuteName() & "_" & Me.Name & ".ini")

    If bolGet = eGetSave.eGet Then
      ' Reset before reading so that a missing file or key leaves the check box off and both
      ' labels hidden.
      Me.ChkSQLServer.Checked = False
      Me.lblConnectOK.Visible = False
      Me.lblConnectNG.Visible = False

      'iniファイルを読込
      If File.Exists(FileName) = False Then
      Else
        'iniファイルが存在している場合、読込む
        Dim objReader As New System.IO.StreamReader(FileName, System.Text.Encoding.GetEncoding("Shift-JIS"))
        Try
          Do
            strData = objReader.ReadLine()
            ' ReadLine returns Nothing at end of file, and in Visual Basic Nothing compares equal
            ' to "". Continue Do therefore jumps to the loop condition, which sees Nothing and
            ' ends the loop.
            If strData = "" Then Continue Do
            ' InStr and Mid are 1-based and split at the first colon, keeping the colon in the
            ' key. For FOLDER_NAME:C:\data, pos is 12, strID is FOLDER_NAME: and strVal is
            ' C:\data, so colons inside the value survive. The dashed header lines have no colon
            ' and are skipped.
            pos = InStr(strData, ":")
            If pos <= 0 Then Continue Do

            strID = Mid(strData, 1, pos)
            strVal = Mid(strData, pos + 1)
            If UCase(strVal) = "TRUE" Then
              bolChk = True
            Else
              bolChk = False
            End If

            Select Case strID
              Case "FOLDER_NAME:" : Me.TxtPath.Text = strVal
            End Select
          Loop While strData IsNot Nothing
          objReader.Close()
        Catch ex As Exception
        End Try
      End If

      Me.PanSQLServer.Enabled = Me.ChkSQLServer.Checked

    Else
      'iniファイル書込み
      If File.Exists(FileName) Then
        ' The old file is deleted first; if it still exists afterwards, the save is abandoned.
        Try
          File.Delete(FileName)
        Catch ex As Exception

        End Try
        If File.Exists(FileName) Then Exit Sub
      End If

      ' Writes the header, including the current time, and then the folder line; write errors are
      ' ignored.
      Dim objWriter As New System.IO.StreamWriter(FileName, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
      Try
        objWriter.WriteLine("------------------------------------------------------")
        objWriter.WriteLine("# File Make Date:" & Format(Now(), "yyyy/MM/dd HH:mm:ss"))
        objWriter.WriteLine("------------------------------------------------------")

        objWriter.WriteLine("FOLDER_NAME:" & Me.TxtPath.Text)
        objWriter.Close()
      Catch ex As Exception
      End Try

    End If
  End Sub

  ''' <summary>
  ''' Uses the same ini format as GetSaveFormSetting, in a separate file ending in SQLServer.ini. It
  ''' holds the SQL Server check, address, database, user, the password in protected form, and which
  ''' connection label was showing.
  ''' </summary>
  Private Sub GetSaveFormSettingSQLServer(ByVal bolGet As eGetSave)
    Dim strPATH As String = pGetPath2NasubyAppSettingExeRoute()
    Dim FileName As String

    Dim pos As Integer = 0

    Dim strData As String
    Dim dblDataNum As Double = 0
    Dim strID As String
    Dim strVal As String = ""
    Dim bolChk As Boolean = False

    FileName = pAdd_PathFile(strPATH, pGetApp2RouteExecuteName() & "_" & Me.Name & "SQLServer.ini")

    If bolGet = eGetSave.eGet Then
      Me.ChkSQLServer.Checked = False
      Me.lblConnectOK.Visible = False
      Me.lblConnectNG.Visible = False

      'iniファイルを読込
      If File.Exists(FileName) = False Then
      Else
        'iniファイルが存在している場合、読込む
        Dim objReader As New System.IO.StreamReader(FileName, System.Text.Encoding.GetEncoding("Shift-JIS"))
        Try
          Do
            strData = objReader.ReadLine()
            If strData = "" Then Continue Do
            pos = InStr(strData, ":")
            If pos <= 0 Then Continue Do

            strID = Mid(strData, 1, pos)
            strVal = Mid(strData, pos + 1)
            ' Booleans are written with Boolean.ToString, which gives True or False, so the
            ' upper-cased compare matches. bolChk is computed for every line, but only the Boolean
            ' keys use it.
            If UCase(strVal) = "TRUE" Then
              bolChk = True
            Else
              bolChk = False
            End If

            Select Case strID
              Case "CHK_SQLSERVER:" : Me.ChkSQLServer.Checked = bolChk

              Case "IPADDRESS:" : Me.TxtIP.Text = strVal
              Case "DATABASE:" : Me.TxtDataBase.Text = strVal
              Case "USER:" : Me.TxtUser.Text = strVal
              ' The password is kept sealed for the current user, as pProtectBase64 writes it.
              Case "PASSWORD:" : Me.TxtPassword.Text = pUnprotectBase64(strVal)
              Case "CONNECT_OK:" : Me.lblConnectOK.Visible = bolChk
              Case "CONNECT_NG:" : Me.lblConnectNG.Visible = bolChk
            End Select
          Loop While strData IsNot Nothing
          objReader.Close()
        Catch ex As Exception
        End Try
      End If

      ' After reading, the panel follows the restored check box, and an empty database name gets
      ' the same default that ChkSQLServer_CheckedChanged uses.
      Me.PanSQLServer.Enabled = Me.ChkSQLServer.Checked
      If Me.ChkSQLServer.Checked Then
        If Me.TxtDataBase.Text.Length = 0 Then Me.TxtDataBase.Text = "repFileListCSV"
      End If

    Else
      'iniファイル書込み
      If File.Exists(FileName) Then
        Try
          File.Delete(FileName)
        Catch ex As Exception

        End Try
        If File.Exists(FileName) Then Exit Sub
      End If

      Dim objWriter As New System.IO.StreamWriter(FileName, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
      Try
        objWriter.WriteLine("------------------------------------------------------")
        objWriter.WriteLine("# File Make Date:" & Format(Now(), "yyyy/MM/dd HH:mm:ss"))
        objWriter.WriteLine("------------------------------------------------------")

        objWriter.WriteLine("CHK_SQLSERVER:" & Me.ChkSQLServer.Checked.ToString)

        objWriter.WriteLine("IPADDRESS:" & Me.TxtIP.Text)
        objWriter.WriteLine("DATABASE:" & Me.TxtDataBase.Text)
        objWriter.WriteLine("USER:" & Me.TxtUser.Text)
        objWriter.WriteLine("PASSWORD:" & pProtectBase64(Me.TxtPassword.Text))
        ' Saving the visible state of both labels lets Load show the last test result without
        ' reconnecting.
        objWriter.WriteLine("CONNECT_OK:" & Me.lblConnectOK.Visible.ToString)
        objWriter.WriteLine("CONNECT_NG:" & Me.lblConnectNG.Visible.ToString)

        objWriter.Close()
      Catch ex As Exception
      End Try


    End If
  End Sub

  '-----------------------------------------------------------------------
  '[機  能] 接続（SQL-SERVER or MDB）
  '[返  値] OK:eRetCode.ok Else:eRetCode.failed
  '[引  数]
  '[備  考]
  '-----------------------------------------------------------------------
  Private Function MDBConnect(Optional ByRef rMsg As String = "") As eRetCode
    ' Starts as failed and becomes ok only when the chosen connection helper reports success.
    Dim fncRet As eRetCode = eRetCode.failed
    Dim bolAccess As Boolean = False

    Dim strFile_MDB As String = pGetMDBFileFull()

    If Me.ChkSQLServer.Checked Then
      'SQLServer接続
      pRetVal = pOLEDBConnectSQLServer(Me.TxtIP.Text, Me.TxtDataBase.Text, Me.TxtUser.Text, Me.TxtPassword.Text, mDBConn, True)
    Else
      pRetVal = pChk_File(strFile_MDB)
      If pRetVal = eRetCode.failed Then
        rMsg = "指定のファイルが存在していません."
        rMsg &= vbCrLf & "管理者に連絡してください."
      Else
        bolAccess = True
        pRetVal = pOLEDBConnectDB(strFile_MDB, mDBConn, "", "", False)
      End If
    End If

    ' A missing local file first sets its own message, but pRetVal is then failed, so this general
    ' text replaces it; callers see only the general text on any failure.
    If pRetVal = eRetCode.failed Then
      rMsg = "データベースに接続できませんでした."
      rMsg &= vbCrLf & "管理者に連絡してください."
    Else
      fncRet = eRetCode.ok
    End If


    Return fncRet
  End Function

  ''' <summary>
  ''' Prepares the shared command for a new statement. OLE DB parameters are positional: each ? in
  ''' strSQL takes the next value of aryValue in order, and the name ? is ignored, so a wrong count
  ''' or order shifts every later column. Clearing first is needed because the import reuses one
  ''' command object.
  ''' </summary>
  Private Sub SetParamCommand(ByVal cmd As OleDbCommand, ByVal strSQL As String, ByVal ParamArray aryValue() As Object)
    cmd.Parameters.Clear()
    cmd.CommandText = strSQL
    For Each objValue As Object In aryValue
      ' DateTime values get OleDbType.Date explicitly. Everything else, including date text from
      ' the CSV, gets the type that AddWithValue infers, so strings reach the database as text.
      If TypeOf objValue Is DateTime Then
        cmd.Parameters.Add("?", OleDbType.Date).Value = objValue
      Else
        cmd.Parameters.AddWithValue("?", objValue)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Full path of the local database in the program folder; used by MDBConnect and the Open MDB
  ''' button.
  ''' </summary>
  Public Function pGetMDBFileFull() As String
    'MDBファイルのフルパス
    pGetMDBFileFull = pAdd_PathFileNet(pGetAppPath(), mFILE_MDB)
  End Function

  '--------------------------------------
  '取込データをファイルリストテーブルに書込み
  'Mdb内ファイルリストデータ 

  '拡張子マスタに存在しない場合は登録
  '--------------------------------------
  Private Function ImportFileListCSVToMDB(strFolder As String) As eRetCode
    ' Imports every .csv directly in strFolder. Lines are tab-split: a 13-field line is a file
    ' entry for T_FILELIST, a 6-field line is a folder entry for T_FOLDER, and other lines are
    ' ignored. When the computer name changes, that computer's earlier data is deleted first. Each
    ' file that added rows gets one LOG_FILELIST row; after all files the extension master is
    ' refreshed and the connection closed.
    Dim fncRet As eRetCode = eRetCode.failed
    Dim strErrMSG As String = ""

    Dim fileno As Integer = 0
    Dim aryFile() As String = Nothing
    Dim strImportFile As String = ""
    Dim strImportFileName As String = ""
    Dim strLine As String = ""
    Dim strSQL As String = ""

    Dim cmd As New OleDbCommand
    Dim dataReader As OleDbDataReader = Nothing
    Dim ary() As String = Nothing
    ' Shown as the start of the run, then reset at each file to time that file.
    Dim datFileStart As DateTime = Now()
    Dim lngTime As Long = 0

    ' dblRowCount counts every ReadLine of a file, including the header and the final read that
    ' returns Nothing.
    Dim dblRowCount As Double = 0
    Dim dblAddCount As Double = 0
    Dim dblAddCountAll As Double = 0
    ' Not reset between files, so the ErrorCount in each log and the first-error rule cover the
    ' whole run.
    Dim intErrCount As Integer = 0

    Dim strComputerName As String = ""
    Dim strComputerName_Bak As String = ""
    Dim strLogErrMsg As String = ""
    Dim infFile As pinfFile = Nothing

    Dim dblSize As Double = 0 '格納されているファイルサイズ
    Dim dblFileCnt As Double = 0 'ファイル数
    Dim lngIdx As Long = 0

    Dim bolSQLSer As Boolean = Me.ChkSQLServer.Checked
    Dim bolChk As Boolean = False

    Dim strFERRFolder As String = pAdd_PathFile(pGetAppPath, "log")
    Dim strFERRFileName As String = ""
    Dim srHistory As StreamWriter = Nothing
    Dim srFile As StreamReader = Nothing
    Dim datFile As Date = Now()

    Dim datFileLastUpdate As Date = Now()

    Dim strC As String = "#"
    Me.LstFile.Items.Clear()
    Me.LstFile.Sorted = False

    If bolSQLSer Then
      strC = "'"
    Else
      strC = "#"
    End If

    Call pCreateFolder(strFERRFolder)

    'コネクション生成
    pRetVal = MDBConnect(strErrMSG)
    ' The specific message from MDBConnect is replaced by one naming the selected database kind.
    If pRetVal = eRetCode.failed Then
      If Me.ChkSQLServer.Checked Then
        strErrMSG = "SQLServerに接続できませんでした."
      Else
        strErrMSG = "MDBファイルに接続できませんでした."
      End If

      MessageBox.Show(Me, strErrMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    Else

      Try
        cmd.Connection = mDBConn
        Me.objProgressBar.Style = ProgressBarStyle.Marquee
        Me.objProgressBar.MarqueeAnimationSpeed = 100
        Me.objProgressBar.Visible = True
        Me.lblStartTime.Text = datFileStart.ToString("yyyy/MM/dd HH:mm:ss")

        Application.DoEvents()

        ' TopDirectoryOnly leaves files in subfolders out. Directory.GetFiles also matches
        ' extensions that merely begin with csv for this three-letter pattern.
        aryFile = System.IO.Directory.GetFiles(strFolder, "*.csv", IO.SearchOption.TopDirectoryOnly)

        If aryFile.Length = 0 Then
        Else

          Me.LstFile.Visible = True
          ' All names are listed first; during processing, the selection marks the current file.
          For fileno = 0 To aryFile.Length - 1
            Me.LstFile.Items.Add(pGetFilePathName2FileNameNet(aryFile(fileno)))
          Next fileno

          'ファイル毎処理スタート------------------------------------------------
          For fileno = 0 To aryFile.Length - 1
            bolChk = False
            Me.LstFile.SelectedIndex = fileno
            ' Reset for each file so that the first data line of every file counts as a computer
            ' change and runs the skip check and the delete.
            strComputerName_Bak = ""
            Application.DoEvents()

            ' When the path contains _filelist in any letter case, the log is named from the path
            ' before that text through pGetFilePathName2FileNameNet. Otherwise the name is log_
            ' plus the three-digit index, so the fourth file gives log_003.
            If Not (aryFile(fileno).ToLower.IndexOf("_filelist") = -1) Then
              strFERRFileName = pGetFilePathName2FileNameNet(aryFile(fileno).Substring(0, aryFile(fileno).ToLower.IndexOf("_filelist")))
            Else
              strFERRFileName = "log_" & fileno.ToString("000")
            End If

            strFERRFileName &= "_" & Now.ToString("yyyyMMdd_HHmmss") & ".log"
            strFERRFileName = pAdd_PathFileNet(strFERRFolder, strFERRFileName)

            ' If the log cannot be created, bolChk stays False and every log write below is
            ' skipped, but the file is still imported.
            Try
              srHistory = New StreamWriter(strFERRFileName, False, System.Text.Encoding.GetEncoding("Shift-JIS"))   'Shift JISで書き込む
              bolChk = True
            Catch ex As Exception
              bolChk = False
            End Try

            ' infFile supplies the size compared with the last import and stored in LOG_FILELIST,
            ' and the name shown in the status label.
            infFile = pGetFileInfo(aryFile(fileno), False)

            Try
              dblRowCount = 0
              dblAddCount = 0

              datFileStart = Now()
              strLogErrMsg = "No Error"

              If bolChk Then
                srHistory.WriteLine("# Import File List")
                srHistory.WriteLine("# App        : " & pGetAppExeName())
                srHistory.WriteLine("# App version: " & pGetAppVersion())
                srHistory.WriteLine("")
              End If

              strImportFile = aryFile(fileno)
              strImportFileName = pGetFilePathName2FileNameNet(aryFile(fileno))
              ' T_FILELIST stores only the file name, with apostrophes replaced by ’.
              strImportFileName = strImportFileName.Replace("'", "’")

              ' FileShare.ReadWrite allows a list that another program still has open for writing
              ' to be read.
              Dim fsFile As Stream = New FileStream(strImportFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
              srFile = New StreamReader(fsFile, System.Text.Encoding.GetEncoding("Shift-JIS"))

              Do
                ' Counted before reading, so the end-of-file read counts too: a header plus three
                ' data lines ends at 5. That value is stored in LOG_FILELIST as ファイル数 and shown as
                ' RowCount in the log.
                dblRowCount += 1
                strLine = srFile.ReadLine()

                ' The first line is treated as a header whatever it contains.
                If dblRowCount = 1 Then
                  'ヘッダーをスキップ
                Else
                  ' An empty line and the Nothing that ends the file both fail this test, so the
                  ' end-of-file pass inserts nothing and Loop While then stops.
                  If strLine <> "" Then
                    ary = strLine.Split(ControlChars.Tab)

                    ' The field count chooses the record kind; a line with any other count is
                    ' skipped without an error.
                    If ary.Length = 13 Then
                      'ファイルリストのデータ
                      strComputerName = ary(0)

                      ' Runs on the first data line and whenever the computer name differs from
                      ' the previous line, so a file's rows for one computer must be contiguous.
                      ' If a name returns after another, this block runs again and deletes the
                      ' rows just added for it.
                      If strComputerName <> strComputerName_Bak Then
                        dblSize = 0
                        strSQL = "Select"
                        strSQL &= " ファイルサイズ"
                        strSQL &= ",作成日"
                        strSQL &= ",ファイル数"

                        strSQL &= " From LOG_FILELIST"
                        strSQL &= " Where 取込ファイル名 = ?"
                        strSQL &= " Order By AUTO_ID Desc"

                        ' Finds the latest LOG_FILELIST row for this list file by its full path
                        ' with ’ in place of apostrophes, the same form the log insert below
                        ' stores.
                        Call SetParamCommand(cmd, strSQL, strImportFile.Replace("'", "’"))
                        dataReader = cmd.ExecuteReader

                        ' With no earlier row, size and count are zero and the date is the
                        ' 2000/01/01 placeholder; a zero size disables the skip check.
                        If dataReader.HasRows = False Then
                          dblSize = 0
                          dblFileCnt = 0
                          datFileLastUpdate = CDate("2000/01/01")
                        Else
                          dataReader.Read()
                          dblSize = pIn2Number(dataReader.Item("ファイルサイズ"))
                          dblFileCnt = pIn2Number(dataReader.Item("ファイル数"))
                          datFileLastUpdate = dataReader.Item("作成日")
                        End If
                        dataReader.Close()

                        If bolChk Then
                          srHistory.WriteLine("")
                          srHistory.WriteLine("# 調査コンピュータ: " & strComputerName)
                          srHistory.WriteLine("# リストファイル名: " & strImportFile)

                          If dblSize > 0 Then
                            srHistory.WriteLine("")
                            srHistory.WriteLine("# 前回処理情報")
                            srHistory.WriteLine("#     処理日      : " & datFileLastUpdate.ToString("yyyy/MM/dd HH:mm:ss"))
                            srHistory.WriteLine("#     レコード数  : " & dblFileCnt.ToString("#,##0"))
                          End If

                          srHistory.WriteLine("")
                        End If

                        ' Unless ChkDeleteImport is on, a file whose size equals the size recorded
                        ' at its last import is taken as already imported. Exit Do leaves it
                        ' without deleting or inserting, dblAddCount stays 0, and no LOG_FILELIST
                        ' row is added.
                        If Me.ChkDeleteImport.Checked = False Then
                          If dblSize > 0 Then
                            If dblSize = infFile.Size Then
                              If bolChk Then
                                srHistory.WriteLine("")
                                srHistory.WriteLine("# 処理済み....")
                                srHistory.WriteLine("")
                              End If
                              Exit Do
                            End If
                          End If
                        Else
                          'データを削除してインポート
                        End If

                        'Delete処理	----------------------------------
                        Me.lblMessageStatus.Text = "前回データを削除中です..." & strComputerName
                        Application.DoEvents()

                        ' Removes every earlier T_FILELIST row of this computer, whatever list
                        ' file it came from, so the new list replaces it completely.
                        strSQL = "Delete From T_FILELIST"
                        strSQL &= " Where コンピュータ名 = ?"

                        Call SetParamCommand(cmd, strSQL, strComputerName)
                        cmd.ExecuteNonQuery()

                        Me.lblMessageStatus.Text = infFile.Name & " - " & strComputerName & " : " & dblRowCount.ToString("#,##0")
                        Application.DoEvents()
                      End If

                      If dblRowCount Mod 100 <> 0 Then
                        Me.lblMessageStatus.Text = infFile.Name & " - " & strComputerName & " : " & dblRowCount.ToString("#,##0")
                        Application.DoEvents()
                      End If


                      ' Fields 2 to 5 go to ファイルフル, ファイル名, フォルダ名 and フォルダ名_ルート, with apostrophes
                      ' stored as ’.
                      ary(2) = ary(2).Replace("'", "’")
                      ary(3) = ary(3).Replace("'", "’")
                      ary(4) = ary(4).Replace("'", "’")
                      ary(5) = ary(5).Replace("'", "’")

                      '作成日、更新日、アクセス日取得。一番新しい日付をファイルリストの最新日付とする
                      datFile = CDate("1999/01/01 00:00:00")

                      ' Fields 8 to 10 are the creation, change and access times. Text that is not
                      ' a date, and 0001/01/01 00:00:00, which IsDate accepts, become 2000/01/01
                      ' 00:00:00, so CDate below cannot fail on them.
                      If IsDate(ary(8)) = False Then ary(8) = "2000/01/01 00:00:00"
                      If IsDate(ary(9)) = False Then ary(9) = "2000/01/01 00:00:00"
                      If IsDate(ary(10)) = False Then ary(10) = "2000/01/01 00:00:00"

                      If ary(8) = "0001/01/01 00:00:00" Then ary(8) = "2000/01/01 00:00:00"
                      If ary(9) = "0001/01/01 00:00:00" Then ary(9) = "2000/01/01 00:00:00"
                      If ary(10) = "0001/01/01 00:00:00" Then ary(10) = "2000/01/01 00:00:00"

                      ' datFile starts at 1999/01/01 and takes the latest of the three normalised
                      ' dates, so it is never earlier than 2000/01/01. If only the change time is
                      ' a real later date, datFile and the year column take it.
                      If datFile < CDate(ary(8)) Then datFile = CDate(ary(8))
                      If datFile < CDate(ary(9)) Then datFile = CDate(ary(9))
                      If datFile < CDate(ary(10)) Then datFile = CDate(ary(10))

                      Try
                        '(分析対象ファイルリスト) -----------------------------------------------------
                        strSQL = " InSert Into T_FILELIST ( "
                        strSQL &= " コンピュータ名"
                        strSQL &= " ,ドライブ名"
                        strSQL &= " ,ファイルフル"
                        strSQL &= " ,ファイル名"
                        strSQL &= " ,フォルダ名"
                        strSQL &= " ,フォルダ名_ルート"
                        strSQL &= " ,拡張子"
                        strSQL &= " ,ファイルサイズ"
                        strSQL &= " ,作成日"
                        strSQL &= " ,変更日"
                        strSQL &= " ,アクセス日"
                        strSQL &= " ,ファイル属性"
                        strSQL &= " ,読み取り専用"
                        strSQL &= " ,ファイル日付最新"
                        strSQL &= " ,ファイル日付最新年"
                        strSQL &= " ,取込ファイル名 "
                        strSQL &= " ) Values ("
                        strSQL &= "   ?"
                        strSQL &= " , ?"
                        strSQL &= " , ?"
                        strSQL &= " , ?"
                        strSQL &= " , ?"
                        strSQL &= " , ?"
                        strSQL &= " , ?"
                        strSQL &= " , ?"
                        strSQL &= " , ?"
                        strSQL &= " , ?"
                        strSQL &= " , ?"
                        strSQL &= " , ?"
                        strSQL &= " , ?"
                        ' The latest date and its year are inlined as literals. The statement
                        ' therefore has 14 placeholders for 16 columns, and SetParamCommand
                        ' receives exactly 14 values: ary(0) to ary(12), then the file name.
                        strSQL &= " , '" & datFile.ToString("yyyy/MM/dd") & "'"
                        strSQL &= " ,  " & datFile.ToString("yyyy")
                        strSQL &= " , ?"
                        strSQL &= " ) "

                        Call SetParamCommand(cmd, strSQL, ary(0), ary(1), ary(2), ary(3), ary(4), ary(5), ary(6), ary(7), ary(8), ary(9), ary(10), ary(11), ary(12), strImportFileName)
                        cmd.ExecuteNonQuery()

                        dblAddCount += 1
                      Catch ex As Exception
                        ' A failing insert costs only that line. The error is counted, the row
                        ' number, raw line and message go to the log, and reading continues.
                        intErrCount += 1
                        If bolChk Then
                          srHistory.WriteLine(dblRowCount.ToString("#,##0"))
                          srHistory.WriteLine("DataRow" & vbTab & strLine)
                          srHistory.WriteLine("Error  " & vbTab & ex.Message)
                        End If
                      End Try

                    ElseIf ary.Length = 6 Then
                      'フォルダサイズリストのデータ
                      strComputerName = ary(1)
                      ' On a computer change, deletes only that computer's T_FOLDER rows for the
                      ' same survey date, keeping other dates. Access receives the date through
                      ' CDate; SQL Server receives the text as read.
                      If strComputerName <> strComputerName_Bak Then
                        Me.lblMessageStatus.Text = "前回データを削除中です..." & strComputerName
                        Application.DoEvents()

                        strSQL = "Delete From T_FOLDER"
                        strSQL &= " Where 調査日         = ?"
                        strSQL &= " And   コンピュータ名 = ?"

                        If bolSQLSer Then
                          Call SetParamCommand(cmd, strSQL, ary(0), strComputerName)
                        Else
                          Call SetParamCommand(cmd, strSQL, CDate(ary(0)), strComputerName)
                        End If
                        cmd.ExecuteNonQuery()

                        Me.lblMessageStatus.Text = infFile.Name & " - " & strComputerName & " : " & dblRowCount.ToString("#,##0")
                        Application.DoEvents()
                      End If

                      strSQL = " InSert Into T_FOLDER ( "
                      strSQL &= "  調査日"
                      strSQL &= " ,コンピュータ名"
                      strSQL &= " ,ドライブ名"
                      strSQL &= " ,フォルダ名"
                      strSQL &= " ,ファイル数"
                      strSQL &= " ,ファイルサイズ計"
                      strSQL &= " ,トップフォルダフラグ"
                      strSQL &= " ,調査日時"
                      strSQL &= " ) Values ("
                      strSQL &= "  ?"
                      strSQL &= " ,?"
                      strSQL &= " ,?"
                      strSQL &= " ,?"
                      strSQL &= " , ?"
                      strSQL &= " , 0 "
                      strSQL &= " , ?"
                      strSQL &= " ,?"
                      strSQL &= " ) "

                      ' Values follow the ? order: date, computer, the folder's first character as
                      ' drive, folder, ary(3) as file count, ary(5) as size total and ary(4) as
                      ' 調査日時; トップフォルダフラグ is the literal 0. Failures here are not caught per line,
                      ' so an empty folder field, where Substring throws, ends the whole file.
                      Call SetParamCommand(cmd, strSQL, ary(0), strComputerName, ary(2).Substring(0, 1), ary(2), ary(3), ary(5), ary(4))
                      cmd.ExecuteNonQuery()
                      dblAddCount += 1
                    End If
                  End If

                  ' Recorded for every line after the header, including empty and skipped lines,
                  ' so an empty line never triggers a new delete.
                  strComputerName_Bak = strComputerName
                End If

                ' The flag stays raised until CmdStart_Click clears it after the run. Every
                ' remaining file therefore stops after its header line, adds nothing and gets no
                ' LOG_FILELIST row.
                If mbolStop Then
                  If bolChk Then
                    srHistory.WriteLine("")
                    srHistory.WriteLine("#中断しました: " & Now.ToString("yyyy/MM/dd HH:mm:ss"))
                    srHistory.WriteLine("")
                  End If
                  Exit Do
                End If

                ' Every hundredth line yields to the UI, one of the points where a Stop click is
                ' processed.
                If dblRowCount Mod 100 = 0 Then
                  Application.DoEvents()
                End If
              Loop While strLine IsNot Nothing
              srFile.Close()
            Catch ex As Exception
              ' Any other error ends this file, and its list is closed. Only the first error of the
              ' whole run is kept as the message for LOG_FILELIST.
              If srFile IsNot Nothing Then srFile.Close()
              intErrCount += 1
              Me.lblCountErr.Text = intErrCount.ToString("#,##0")
              Application.DoEvents()

              If intErrCount = 1 Then
                strErrMSG = "ImportFileListCSVToMDB.レコード追加でエラーがありました."
                strErrMSG &= vbCrLf & " " & ex.Message
                strErrMSG &= vbCrLf & "のエラーがありました."
                strLogErrMsg = strErrMSG.Replace(vbCrLf, " ")
              End If
              If bolChk Then
                srHistory.WriteLine(intErrCount.ToString("#,##0"))
                srHistory.WriteLine("Error  " & vbTab & ex.Message)
              End If
            End Try


            dblAddCountAll += dblRowCount '総レコード数
            ' Whole seconds since this file started, used in LOG_FILELIST and in the log footer.
            lngTime = DateDiff(DateInterval.Second, datFileStart, Now)

            ' Files that added nothing leave no LOG_FILELIST row: empty files, files skipped as
            ' already imported, stopped files and files that failed before their first insert.
            If dblAddCount = 0 Then
              '処理なし

            Else
              'DBログを追加(処理情報) -----------------------------------------------------
              If bolSQLSer = True Then
                ' For SQL Server the insert supplies AUTO_ID itself as the current maximum plus
                ' one; if no row comes back, lngIdx stays 0 and becomes 1. For Access the column
                ' is left out.
                lngIdx = 0
                strSQL = "Select"
                strSQL &= " MAX(AUTO_ID) as mAUTO_ID"
                strSQL &= " From LOG_FILELIST"
                Call SetParamCommand(cmd, strSQL)
                dataReader = cmd.ExecuteReader

                If dataReader.HasRows = False Then
                Else
                  dataReader.Read()
                  lngIdx = pIn2Number(dataReader.Item("mAUTO_ID"))
                End If
                dataReader.Close()
                lngIdx += 1
              End If
              Try
                ' Row count, seconds, current time and file size are inlined; the computer name,
                ' file path and error text are parameters, in that order. The computer name is the
                ' last one read in this file. The error text stays No Error unless this file's
                ' ending error was the first error of the run, per-line failures included. Errors
                ' of this insert are ignored.
                strSQL = " InSert Into LOG_FILELIST ( "
                strSQL &= "  コンピュータ名"
                strSQL &= " ,取込ファイル名"
                strSQL &= " ,ファイル数"
                strSQL &= " ,処理時間"
                strSQL &= " ,作成日"
                strSQL &= " ,エラーメッセージ"
                strSQL &= " ,ファイルサイズ"
                If bolSQLSer Then
                  strSQL &= " ,AUTO_ID "
                End If
                strSQL &= " ) Values ("
                strSQL &= "  ?"
                strSQL &= " ,?"
                strSQL &= " , " & dblRowCount.ToString
                strSQL &= " , " & lngTime
                strSQL &= " ,'" & Format(Now(), "yyyy/MM/dd HH:mm:ss") & "'"
                strSQL &= " ,?"
                strSQL &= " , " & infFile.Size.ToString
                If bolSQLSer Then
                  strSQL &= " , " & lngIdx
                End If
                strSQL &= " ) "

                Call SetParamCommand(cmd, strSQL, strComputerName, strImportFile.Replace("'", "’"), strLogErrMsg.Replace("'", "’"))
                cmd.ExecuteNonQuery()
              Catch ex As Exception

              End Try
            End If

            If bolChk Then
              srHistory.WriteLine("")
              srHistory.WriteLine("# 開始       : " & datFileStart.ToString("yyyy/MM/dd HH:mm:ss"))
              srHistory.WriteLine("# 終了       : " & Now.ToString("yyyy/MM/dd HH:mm:ss"))
              ' Minutes and seconds appear only beyond 60 seconds, and the seconds are not
              ' zero-padded: 125 seconds prints 2:5.
              If lngTime > 60 Then
                srHistory.WriteLine("#   処理時間 : " & (lngTime \ 60).ToString("#,##0") & ":" & (lngTime Mod 60).ToString("#,##0"))
              End If
              srHistory.WriteLine("#   (総秒数) : " & lngTime.ToString("#,##0"))
              srHistory.WriteLine("")
              srHistory.WriteLine("# RowCount   : " & dblRowCount.ToString("#,##0"))
              srHistory.WriteLine("# ErrorCount : " & intErrCount.ToString("#,##0"))
              srHistory.WriteLine("")
              srHistory.WriteLine(dblRowCount.ToString("#,##0"))
              srHistory.Close()
              srHistory.Dispose()
            End If

          Next fileno
        End If

      Catch ex As Exception
        ' Errors outside a file's own handler, such as the folder listing or the AUTO_ID lookup,
        ' stop the remaining files; the extension update below still runs.
        strErrMSG = "ImportFileListCSVToMDB.取込を中断しました." & vbCrLf & " " & ex.Message
        MessageBox.Show(Me, strErrMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
      End Try

      '拡張子マスタの更新処理
      Try
        ' Refreshes the extension master from all of T_FILELIST, not only this run's rows. The
        ' work table gets each distinct non-empty extension, those missing from M_EXTEND are
        ' added, and a classification from INI_EXTEND fills 分類名 only where it is null, so existing
        ' classifications are kept. Errors here are ignored.
        strSQL = " Delete From WK_M_EXTEND"
        ' Cleared so that values left from the last parameterised statement are not sent with
        ' these statements, which have no placeholders.
        cmd.Parameters.Clear()
        cmd.CommandText = strSQL
        cmd.ExecuteNonQuery()

        strSQL = "INSERT INTO WK_M_EXTEND ( 拡張子 )"
        strSQL &= " SELECT t.拡張子 "
        strSQL &= " FROM T_FILELIST AS t"
        strSQL &= " WHERE t.拡張子 <>'' "
        strSQL &= " GROUP BY t.拡張子"
        cmd.CommandText = strSQL
        cmd.ExecuteNonQuery()

        strSQL = " INSERT INTO M_EXTEND ( 拡張子 )"
        strSQL &= " Select wk.拡張子"
        strSQL &= " From WK_M_EXTEND As wk "
        strSQL &= "    LEFT Join M_EXTEND As m "
        strSQL &= "        On wk.拡張子 = m.拡張子 "
        strSQL &= " Where m.拡張子 Is Null"
        cmd.CommandText = strSQL
        cmd.ExecuteNonQuery()

        strSQL = "UPDATE M_EXTEND AS m "
        strSQL &= "    INNER JOIN INI_EXTEND AS i "
        strSQL &= "         ON m.拡張子 = i.拡張子 "
        strSQL &= " SET m.分類名 = [i].[分類名]"
        strSQL &= " Where m.分類名 is null"
        cmd.CommandText = strSQL
        cmd.ExecuteNonQuery()

      Catch ex As Exception

      End Try

      ' The connection does not outlive the import; the next import connects again through
      ' MDBConnect.
      mDBConn.Close()
      mDBConn.Dispose()

      If bolSQLSer = True Then
      Else
        Me.lblMessageStatus.Text = ""
      End If
    End If

    ' Runs whether or not the connection succeeded, returning the progress bar, status label, file
    ' list and start time to their idle state.
    Me.objProgressBar.Style = ProgressBarStyle.Blocks
    Me.objProgressBar.MarqueeAnimationSpeed = 0
    Me.objProgressBar.Visible = False
    Me.lblMessageStatus.Text = ""
    Me.LstFile.Visible = False
    Me.lblStartTime.Text = ""


    Return fncRet
  End Function


End Class
