Option Explicit On

''' <summary>
''' The window helpers the import form calls: saved position, buttons and labels, the folder
''' dialog, Explorer, the settings folder, the sealed password and the database connections.
''' </summary>
Module basCommForm

	Public Enum eGetSave
		eGet = 0
		eSave = 1
	End Enum

	''' <summary>
	''' The folder the settings files go in: "AppSetting" beside the exe, made when missing.
	''' </summary>
	Public Function pGetPath2NasubyAppSettingExeRoute() As String
		Dim strPath As String = pAdd_PathFile(pGetAppPath(), "AppSetting")
		pCreateFolder(strPath)
		Return strPath
	End Function

	''' <summary>The exe's name without its extension, e.g. "lorlaLio".</summary>
	Public Function pGetApp2RouteExecuteName() As String
		Return System.IO.Path.GetFileNameWithoutExtension(pGetAppExeName())
	End Function

	''' <summary>The exe's file name, e.g. "lorlaLio.exe".</summary>
	Public Function pGetAppExeName() As String
		Return System.IO.Path.GetFileName(System.Reflection.Assembly.GetExecutingAssembly().Location)
	End Function

	''' <summary>
	''' Gets or saves the form's settings in "&lt;exe&gt;_&lt;form&gt;_Form.ini" in the settings
	''' folder. Only bolLocation (the form's position) is acted on; the other flags are taken for
	''' the callers' form.
	''' </summary>
	Public Sub pGetSaveFormSetting(bolGet As eGetSave, frm As System.Windows.Forms.Form,
		bolFlag1 As Boolean, bolFlag2 As Boolean, bolLocation As Boolean,
		bolFlag4 As Boolean, bolFlag5 As Boolean, bolFlag6 As Boolean, bolFlag7 As Boolean)

		Dim strFile As String = pAdd_PathFile(pGetPath2NasubyAppSettingExeRoute(), pGetApp2RouteExecuteName() & "_" & frm.Name & "_Form.ini")
		If bolLocation = False Then Exit Sub

		If bolGet = eGetSave.eSave Then
			System.IO.File.WriteAllLines(strFile, {"LEFT:" & frm.Left, "TOP:" & frm.Top})
		ElseIf System.IO.File.Exists(strFile) Then
			Dim aryVal As New Dictionary(Of String, Integer)
			For Each strLine As String In System.IO.File.ReadAllLines(strFile)
				Dim pos As Integer = InStr(strLine, ":")
				If pos > 0 Then aryVal(Left(strLine, pos)) = CInt(pIn2Number(Mid(strLine, pos + 1)))
			Next
			If aryVal.ContainsKey("LEFT:") AndAlso aryVal.ContainsKey("TOP:") Then
				frm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
				frm.Location = New System.Drawing.Point(aryVal("LEFT:"), aryVal("TOP:"))
			End If
		End If
	End Sub

	''' <summary>
	''' Enables or disables the form's buttons (with bolAll every control), looking into panels
	''' and other containers with bolSub.
	''' </summary>
	Public Sub pEnabledCommandBoutton(frm As System.Windows.Forms.Control, bolEnabled As Boolean, bolAll As Boolean, bolSub As Boolean)
		For Each ctl As System.Windows.Forms.Control In frm.Controls
			If bolAll OrElse TypeOf ctl Is System.Windows.Forms.Button Then ctl.Enabled = bolEnabled
			If bolSub AndAlso ctl.HasChildren Then pEnabledCommandBoutton(ctl, bolEnabled, bolAll, bolSub)
		Next
		System.Windows.Forms.Application.DoEvents()
	End Sub

	''' <summary>Shows the label with the text, or hides it.</summary>
	Public Sub pShowMessageLabel(frm As System.Windows.Forms.Form, lbl As System.Windows.Forms.Label, bolShow As Boolean, strMsg As String)
		lbl.Text = strMsg
		lbl.Visible = bolShow
		lbl.BringToFront()
		frm.Refresh()
	End Sub

	''' <summary>A folder dialog starting at strFolder; "" when cancelled.</summary>
	Public Function pOpenFolderDialog(strTitle As String, strFolder As String, bolNewFolder As Boolean) As String
		Using dlg As New System.Windows.Forms.FolderBrowserDialog
			dlg.Description = strTitle
			dlg.SelectedPath = strFolder
			dlg.ShowNewFolderButton = bolNewFolder
			If dlg.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return ""
			Return dlg.SelectedPath
		End Using
	End Function

	Public Sub pOpenExploer(strPath As String)
		Process.Start("explorer.exe", strPath)
	End Sub

	''' <summary>
	''' The text sealed for the current Windows user (DPAPI) from its UTF-8 bytes, as Base64, so a
	''' password in a settings file cannot be read back by anyone else.
	''' </summary>
	Public Function pProtectBase64(strText As String) As String
		Return Convert.ToBase64String(System.Security.Cryptography.ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(strText), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
	End Function

	''' <summary>The text back from pProtectBase64; "" when it cannot be unsealed (another user, or not sealed).</summary>
	Public Function pUnprotectBase64(strBase64 As String) As String
		Try
			Return System.Text.Encoding.UTF8.GetString(System.Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(strBase64), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
		Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is System.Security.Cryptography.CryptographicException
			Return ""
		End Try
	End Function

	''' <summary>
	''' Opens the Access file into cn. The user and password go to the database password;
	''' bolFlag is taken for the callers' form.
	''' </summary>
	Public Function pOLEDBConnectDB(strFile As String, ByRef cn As System.Data.OleDb.OleDbConnection, strUser As String, strPassword As String, bolFlag As Boolean) As eRetCode
		Return pOLEDBOpen("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFile & ";User ID=" & strUser & ";Jet OLEDB:Database Password=" & strPassword & ";", cn)
	End Function

	''' <summary>
	''' Opens the SQL Server database into cn with its own login; bolFlag is taken for the
	''' callers' form.
	''' </summary>
	Public Function pOLEDBConnectSQLServer(strServer As String, strDataBase As String, strUser As String, strPassword As String, ByRef cn As System.Data.OleDb.OleDbConnection, bolFlag As Boolean) As eRetCode
		Return pOLEDBOpen("Provider=SQLOLEDB;Data Source=" & strServer & ";Initial Catalog=" & strDataBase & ";User ID=" & strUser & ";Password=" & strPassword & ";", cn)
	End Function

	Private Function pOLEDBOpen(strConnect As String, ByRef cn As System.Data.OleDb.OleDbConnection) As eRetCode
		Try
			cn = New System.Data.OleDb.OleDbConnection(strConnect)
			cn.Open()
			Return eRetCode.ok
		Catch ex As Exception
			Return eRetCode.failed
		End Try
	End Function

End Module
