<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileListCSVimport
  Inherits System.Windows.Forms.Form

  'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Windows フォーム デザイナーで必要です。
  Private components As System.ComponentModel.IContainer

  'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
  'Windows フォーム デザイナーを使用して変更できます。  
  'コード エディターを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileListCSVimport))
    Me.CmdOpen = New System.Windows.Forms.Button()
    Me.CmdClose = New System.Windows.Forms.Button()
    Me.CmdRef = New System.Windows.Forms.Button()
    Me.TxtPath = New System.Windows.Forms.TextBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.lblMessage = New System.Windows.Forms.Label()
    Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
    Me.objProgressBar = New System.Windows.Forms.ToolStripProgressBar()
    Me.lblMessageStatus = New System.Windows.Forms.ToolStripStatusLabel()
    Me.ChkDeleteImport = New System.Windows.Forms.CheckBox()
    Me.CmdOpenMDB = New System.Windows.Forms.Button()
    Me.CmdStart = New System.Windows.Forms.Button()
    Me.ChkSQLServer = New System.Windows.Forms.CheckBox()
    Me.PanSQLServer = New System.Windows.Forms.Panel()
    Me.lblConnectOK = New System.Windows.Forms.Label()
    Me.lblConnectNG = New System.Windows.Forms.Label()
    Me.TxtPassword = New System.Windows.Forms.TextBox()
    Me.TxtUser = New System.Windows.Forms.TextBox()
    Me.TxtDataBase = New System.Windows.Forms.TextBox()
    Me.TxtIP = New System.Windows.Forms.TextBox()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.CmdConnectTest = New System.Windows.Forms.Button()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.LstFile = New System.Windows.Forms.ListBox()
    Me.CmdStop = New System.Windows.Forms.Button()
    Me.lblCountErr = New System.Windows.Forms.Label()
    Me.cmdLog = New System.Windows.Forms.Button()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.lblStartTime = New System.Windows.Forms.Label()
    Me.StatusStrip1.SuspendLayout()
    Me.PanSQLServer.SuspendLayout()
    Me.SuspendLayout()
    '
    'CmdOpen
    '
    Me.CmdOpen.Location = New System.Drawing.Point(434, 96)
    Me.CmdOpen.Name = "CmdOpen"
    Me.CmdOpen.Size = New System.Drawing.Size(44, 23)
    Me.CmdOpen.TabIndex = 114
    Me.CmdOpen.TabStop = False
    Me.CmdOpen.Text = "開く"
    Me.CmdOpen.UseVisualStyleBackColor = True
    '
    'CmdClose
    '
    Me.CmdClose.BackColor = System.Drawing.Color.Silver
    Me.CmdClose.Location = New System.Drawing.Point(423, 8)
    Me.CmdClose.Name = "CmdClose"
    Me.CmdClose.Size = New System.Drawing.Size(55, 45)
    Me.CmdClose.TabIndex = 109
    Me.CmdClose.TabStop = False
    Me.CmdClose.Text = "閉じる"
    Me.CmdClose.UseVisualStyleBackColor = False
    '
    'CmdRef
    '
    Me.CmdRef.Location = New System.Drawing.Point(434, 72)
    Me.CmdRef.Name = "CmdRef"
    Me.CmdRef.Size = New System.Drawing.Size(44, 23)
    Me.CmdRef.TabIndex = 108
    Me.CmdRef.TabStop = False
    Me.CmdRef.Text = "参照"
    Me.CmdRef.UseVisualStyleBackColor = True
    '
    'TxtPath
    '
    Me.TxtPath.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.TxtPath.ForeColor = System.Drawing.Color.White
    Me.TxtPath.Location = New System.Drawing.Point(23, 74)
    Me.TxtPath.Name = "TxtPath"
    Me.TxtPath.ReadOnly = True
    Me.TxtPath.Size = New System.Drawing.Size(404, 19)
    Me.TxtPath.TabIndex = 107
    Me.TxtPath.TabStop = False
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(9, 58)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(186, 12)
    Me.Label1.TabIndex = 106
    Me.Label1.Text = "格納フォルダ(拡張子.csvが分析対象)"
    '
    'lblMessage
    '
    Me.lblMessage.BackColor = System.Drawing.Color.Yellow
    Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblMessage.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblMessage.Location = New System.Drawing.Point(301, 103)
    Me.lblMessage.Name = "lblMessage"
    Me.lblMessage.Size = New System.Drawing.Size(240, 30)
    Me.lblMessage.TabIndex = 115
    Me.lblMessage.Text = "Message"
    Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'StatusStrip1
    '
    Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objProgressBar, Me.lblMessageStatus})
    Me.StatusStrip1.Location = New System.Drawing.Point(0, 257)
    Me.StatusStrip1.Name = "StatusStrip1"
    Me.StatusStrip1.Size = New System.Drawing.Size(491, 22)
    Me.StatusStrip1.TabIndex = 116
    Me.StatusStrip1.Text = "StatusStrip1"
    '
    'objProgressBar
    '
    Me.objProgressBar.Name = "objProgressBar"
    Me.objProgressBar.Size = New System.Drawing.Size(100, 16)
    Me.objProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
    '
    'lblMessageStatus
    '
    Me.lblMessageStatus.Name = "lblMessageStatus"
    Me.lblMessageStatus.Size = New System.Drawing.Size(12, 17)
    Me.lblMessageStatus.Text = "-"
    '
    'ChkDeleteImport
    '
    Me.ChkDeleteImport.AutoSize = True
    Me.ChkDeleteImport.Checked = True
    Me.ChkDeleteImport.CheckState = System.Windows.Forms.CheckState.Checked
    Me.ChkDeleteImport.Location = New System.Drawing.Point(74, 103)
    Me.ChkDeleteImport.Name = "ChkDeleteImport"
    Me.ChkDeleteImport.Size = New System.Drawing.Size(310, 16)
    Me.ChkDeleteImport.TabIndex = 117
    Me.ChkDeleteImport.TabStop = False
    Me.ChkDeleteImport.Text = "コンピュータ名に一致する、取込済みの前回データは削除する"
    Me.ChkDeleteImport.UseVisualStyleBackColor = True
    '
    'CmdOpenMDB
    '
    Me.CmdOpenMDB.Image = My.Resources.Resources.MSACCESS_0
    Me.CmdOpenMDB.Location = New System.Drawing.Point(362, 8)
    Me.CmdOpenMDB.Name = "CmdOpenMDB"
    Me.CmdOpenMDB.Size = New System.Drawing.Size(55, 45)
    Me.CmdOpenMDB.TabIndex = 111
    Me.CmdOpenMDB.TabStop = False
    Me.CmdOpenMDB.UseVisualStyleBackColor = True
    '
    'CmdStart
    '
    Me.CmdStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.CmdStart.Image = My.Resources.Resources.msoev_0
    Me.CmdStart.Location = New System.Drawing.Point(21, 8)
    Me.CmdStart.Name = "CmdStart"
    Me.CmdStart.Size = New System.Drawing.Size(55, 45)
    Me.CmdStart.TabIndex = 110
    Me.CmdStart.TabStop = False
    Me.CmdStart.UseVisualStyleBackColor = False
    '
    'ChkSQLServer
    '
    Me.ChkSQLServer.AutoSize = True
    Me.ChkSQLServer.Location = New System.Drawing.Point(74, 126)
    Me.ChkSQLServer.Name = "ChkSQLServer"
    Me.ChkSQLServer.Size = New System.Drawing.Size(184, 16)
    Me.ChkSQLServer.TabIndex = 118
    Me.ChkSQLServer.TabStop = False
    Me.ChkSQLServer.Text = "SQLServer接続(データの保存先)"
    Me.ChkSQLServer.UseVisualStyleBackColor = True
    '
    'PanSQLServer
    '
    Me.PanSQLServer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.PanSQLServer.Controls.Add(Me.lblConnectOK)
    Me.PanSQLServer.Controls.Add(Me.lblConnectNG)
    Me.PanSQLServer.Controls.Add(Me.TxtPassword)
    Me.PanSQLServer.Controls.Add(Me.TxtUser)
    Me.PanSQLServer.Controls.Add(Me.TxtDataBase)
    Me.PanSQLServer.Controls.Add(Me.TxtIP)
    Me.PanSQLServer.Controls.Add(Me.Label5)
    Me.PanSQLServer.Controls.Add(Me.CmdConnectTest)
    Me.PanSQLServer.Controls.Add(Me.Label4)
    Me.PanSQLServer.Controls.Add(Me.Label3)
    Me.PanSQLServer.Controls.Add(Me.Label2)
    Me.PanSQLServer.Location = New System.Drawing.Point(74, 147)
    Me.PanSQLServer.Name = "PanSQLServer"
    Me.PanSQLServer.Size = New System.Drawing.Size(343, 107)
    Me.PanSQLServer.TabIndex = 119
    '
    'lblConnectOK
    '
    Me.lblConnectOK.BackColor = System.Drawing.Color.Blue
    Me.lblConnectOK.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblConnectOK.ForeColor = System.Drawing.Color.White
    Me.lblConnectOK.Location = New System.Drawing.Point(286, 55)
    Me.lblConnectOK.Name = "lblConnectOK"
    Me.lblConnectOK.Size = New System.Drawing.Size(55, 54)
    Me.lblConnectOK.TabIndex = 130
    Me.lblConnectOK.Text = "Connect" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "OK"
    Me.lblConnectOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'lblConnectNG
    '
    Me.lblConnectNG.BackColor = System.Drawing.Color.Red
    Me.lblConnectNG.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblConnectNG.ForeColor = System.Drawing.Color.White
    Me.lblConnectNG.Location = New System.Drawing.Point(275, 41)
    Me.lblConnectNG.Name = "lblConnectNG"
    Me.lblConnectNG.Size = New System.Drawing.Size(55, 54)
    Me.lblConnectNG.TabIndex = 129
    Me.lblConnectNG.Text = "Connect" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Error"
    Me.lblConnectNG.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'TxtPassword
    '
    Me.TxtPassword.Location = New System.Drawing.Point(116, 76)
    Me.TxtPassword.Name = "TxtPassword"
    Me.TxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.TxtPassword.Size = New System.Drawing.Size(153, 19)
    Me.TxtPassword.TabIndex = 128
    '
    'TxtUser
    '
    Me.TxtUser.Location = New System.Drawing.Point(116, 55)
    Me.TxtUser.Name = "TxtUser"
    Me.TxtUser.Size = New System.Drawing.Size(153, 19)
    Me.TxtUser.TabIndex = 127
    '
    'TxtDataBase
    '
    Me.TxtDataBase.Location = New System.Drawing.Point(116, 34)
    Me.TxtDataBase.Name = "TxtDataBase"
    Me.TxtDataBase.Size = New System.Drawing.Size(153, 19)
    Me.TxtDataBase.TabIndex = 126
    '
    'TxtIP
    '
    Me.TxtIP.Location = New System.Drawing.Point(116, 13)
    Me.TxtIP.Name = "TxtIP"
    Me.TxtIP.Size = New System.Drawing.Size(153, 19)
    Me.TxtIP.TabIndex = 125
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(48, 37)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(62, 12)
    Me.Label5.TabIndex = 124
    Me.Label5.Text = "データベース"
    '
    'CmdConnectTest
    '
    Me.CmdConnectTest.Location = New System.Drawing.Point(275, 11)
    Me.CmdConnectTest.Name = "CmdConnectTest"
    Me.CmdConnectTest.Size = New System.Drawing.Size(55, 23)
    Me.CmdConnectTest.TabIndex = 123
    Me.CmdConnectTest.TabStop = False
    Me.CmdConnectTest.Text = "接続"
    Me.CmdConnectTest.UseVisualStyleBackColor = True
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(53, 79)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(52, 12)
    Me.Label4.TabIndex = 122
    Me.Label4.Text = "パスワード"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(53, 58)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(57, 12)
    Me.Label3.TabIndex = 121
    Me.Label3.Text = "ユーザー名"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(19, 16)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(91, 12)
    Me.Label2.TabIndex = 120
    Me.Label2.Text = "サーバーIPアドレス"
    '
    'LstFile
    '
    Me.LstFile.FormattingEnabled = True
    Me.LstFile.ItemHeight = 12
    Me.LstFile.Location = New System.Drawing.Point(434, 147)
    Me.LstFile.Name = "LstFile"
    Me.LstFile.Size = New System.Drawing.Size(120, 88)
    Me.LstFile.TabIndex = 120
    '
    'CmdStop
    '
    Me.CmdStop.BackColor = System.Drawing.Color.Red
    Me.CmdStop.ForeColor = System.Drawing.Color.White
    Me.CmdStop.Location = New System.Drawing.Point(301, 8)
    Me.CmdStop.Name = "CmdStop"
    Me.CmdStop.Size = New System.Drawing.Size(55, 45)
    Me.CmdStop.TabIndex = 121
    Me.CmdStop.TabStop = False
    Me.CmdStop.Text = "中止"
    Me.CmdStop.UseVisualStyleBackColor = False
    Me.CmdStop.Visible = False
    '
    'lblCountErr
    '
    Me.lblCountErr.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.lblCountErr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblCountErr.ForeColor = System.Drawing.Color.Black
    Me.lblCountErr.Location = New System.Drawing.Point(330, 126)
    Me.lblCountErr.Name = "lblCountErr"
    Me.lblCountErr.Size = New System.Drawing.Size(86, 18)
    Me.lblCountErr.TabIndex = 122
    Me.lblCountErr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'cmdLog
    '
    Me.cmdLog.Location = New System.Drawing.Point(434, 147)
    Me.cmdLog.Name = "cmdLog"
    Me.cmdLog.Size = New System.Drawing.Size(44, 23)
    Me.cmdLog.TabIndex = 123
    Me.cmdLog.TabStop = False
    Me.cmdLog.Text = "ログ"
    Me.cmdLog.UseVisualStyleBackColor = True
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Location = New System.Drawing.Point(82, 9)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(77, 12)
    Me.Label6.TabIndex = 124
    Me.Label6.Text = "処理開始時間"
    '
    'lblStartTime
    '
    Me.lblStartTime.BackColor = System.Drawing.Color.Navy
    Me.lblStartTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lblStartTime.ForeColor = System.Drawing.Color.White
    Me.lblStartTime.Location = New System.Drawing.Point(103, 25)
    Me.lblStartTime.Name = "lblStartTime"
    Me.lblStartTime.Size = New System.Drawing.Size(141, 20)
    Me.lblStartTime.TabIndex = 125
    Me.lblStartTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'frmFileListCSVimport
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(491, 279)
    Me.Controls.Add(Me.lblStartTime)
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.cmdLog)
    Me.Controls.Add(Me.lblCountErr)
    Me.Controls.Add(Me.lblMessage)
    Me.Controls.Add(Me.CmdStop)
    Me.Controls.Add(Me.LstFile)
    Me.Controls.Add(Me.PanSQLServer)
    Me.Controls.Add(Me.ChkSQLServer)
    Me.Controls.Add(Me.ChkDeleteImport)
    Me.Controls.Add(Me.StatusStrip1)
    Me.Controls.Add(Me.CmdOpen)
    Me.Controls.Add(Me.CmdOpenMDB)
    Me.Controls.Add(Me.CmdStart)
    Me.Controls.Add(Me.CmdClose)
    Me.Controls.Add(Me.CmdRef)
    Me.Controls.Add(Me.TxtPath)
    Me.Controls.Add(Me.Label1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.Name = "frmFileListCSVimport"
    Me.Text = "Import FileListCSV"
    Me.StatusStrip1.ResumeLayout(False)
    Me.StatusStrip1.PerformLayout()
    Me.PanSQLServer.ResumeLayout(False)
    Me.PanSQLServer.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents CmdOpen As System.Windows.Forms.Button
  Friend WithEvents CmdOpenMDB As System.Windows.Forms.Button
  Friend WithEvents CmdStart As System.Windows.Forms.Button
  Friend WithEvents CmdClose As System.Windows.Forms.Button
  Friend WithEvents CmdRef As System.Windows.Forms.Button
  Friend WithEvents TxtPath As System.Windows.Forms.TextBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents lblMessage As System.Windows.Forms.Label
  Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
  Friend WithEvents objProgressBar As System.Windows.Forms.ToolStripProgressBar
  Friend WithEvents lblMessageStatus As System.Windows.Forms.ToolStripStatusLabel
  Friend WithEvents ChkDeleteImport As System.Windows.Forms.CheckBox
  Friend WithEvents ChkSQLServer As System.Windows.Forms.CheckBox
  Friend WithEvents PanSQLServer As System.Windows.Forms.Panel
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
  Friend WithEvents TxtUser As System.Windows.Forms.TextBox
  Friend WithEvents TxtDataBase As System.Windows.Forms.TextBox
  Friend WithEvents TxtIP As System.Windows.Forms.TextBox
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents CmdConnectTest As System.Windows.Forms.Button
  Friend WithEvents lblConnectNG As System.Windows.Forms.Label
  Friend WithEvents lblConnectOK As System.Windows.Forms.Label
  Friend WithEvents LstFile As System.Windows.Forms.ListBox
  Friend WithEvents CmdStop As System.Windows.Forms.Button
  Friend WithEvents lblCountErr As System.Windows.Forms.Label
  Friend WithEvents cmdLog As System.Windows.Forms.Button
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents lblStartTime As System.Windows.Forms.Label
End Class
