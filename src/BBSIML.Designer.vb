<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BBSIML
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BBSIML))
        Me.lblReqCnt = New System.Windows.Forms.Label()
        Me.lbl_cnt = New System.Windows.Forms.Label()
        Me.chkbox_ErrLog = New System.Windows.Forms.CheckBox()
        Me.chkBox_MessLog = New System.Windows.Forms.CheckBox()
        Me.lbl_RemoteStatus = New System.Windows.Forms.Label()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.btnLogin = New System.Windows.Forms.Button()
        Me.btnlogout = New System.Windows.Forms.Button()
        Me.lbl_CTCLStatus = New System.Windows.Forms.Label()
        Me.btnGetData = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MesaageLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProxyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsiniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaDownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TMR_SENDMSGTOSERVER = New System.Windows.Forms.Timer(Me.components)
        Me.lbl_BroadCastMsg = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblReqCnt
        '
        Me.lblReqCnt.AutoSize = True
        Me.lblReqCnt.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblReqCnt.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReqCnt.Location = New System.Drawing.Point(232, 5)
        Me.lblReqCnt.Name = "lblReqCnt"
        Me.lblReqCnt.Size = New System.Drawing.Size(114, 13)
        Me.lblReqCnt.TabIndex = 2
        Me.lblReqCnt.Text = "Receive Records"
        Me.lblReqCnt.Visible = False
        '
        'lbl_cnt
        '
        Me.lbl_cnt.AutoSize = True
        Me.lbl_cnt.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_cnt.Location = New System.Drawing.Point(368, 6)
        Me.lbl_cnt.Name = "lbl_cnt"
        Me.lbl_cnt.Size = New System.Drawing.Size(15, 13)
        Me.lbl_cnt.TabIndex = 3
        Me.lbl_cnt.Text = "0"
        Me.lbl_cnt.Visible = False
        '
        'chkbox_ErrLog
        '
        Me.chkbox_ErrLog.AutoSize = True
        Me.chkbox_ErrLog.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkbox_ErrLog.Location = New System.Drawing.Point(12, 243)
        Me.chkbox_ErrLog.Name = "chkbox_ErrLog"
        Me.chkbox_ErrLog.Size = New System.Drawing.Size(87, 17)
        Me.chkbox_ErrLog.TabIndex = 6
        Me.chkbox_ErrLog.Text = "Error Log"
        Me.chkbox_ErrLog.UseVisualStyleBackColor = True
        Me.chkbox_ErrLog.Visible = False
        '
        'chkBox_MessLog
        '
        Me.chkBox_MessLog.AutoSize = True
        Me.chkBox_MessLog.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBox_MessLog.Location = New System.Drawing.Point(80, 243)
        Me.chkBox_MessLog.Name = "chkBox_MessLog"
        Me.chkBox_MessLog.Size = New System.Drawing.Size(109, 17)
        Me.chkBox_MessLog.TabIndex = 7
        Me.chkBox_MessLog.Text = "Message Log"
        Me.chkBox_MessLog.UseVisualStyleBackColor = True
        Me.chkBox_MessLog.Visible = False
        '
        'lbl_RemoteStatus
        '
        Me.lbl_RemoteStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_RemoteStatus.Location = New System.Drawing.Point(12, 64)
        Me.lbl_RemoteStatus.Name = "lbl_RemoteStatus"
        Me.lbl_RemoteStatus.Size = New System.Drawing.Size(405, 56)
        Me.lbl_RemoteStatus.TabIndex = 8
        Me.lbl_RemoteStatus.Text = "Remote Server Status"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon1.BalloonTipText = "OTD Ver 1.6"
        Me.NotifyIcon1.BalloonTipTitle = "OTD Ver 1.6"
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Trade Message 1.6"
        Me.NotifyIcon1.Visible = True
        '
        'btnLogin
        '
        Me.btnLogin.Location = New System.Drawing.Point(185, 243)
        Me.btnLogin.Name = "btnLogin"
        Me.btnLogin.Size = New System.Drawing.Size(54, 23)
        Me.btnLogin.TabIndex = 9
        Me.btnLogin.Text = "Login"
        Me.btnLogin.UseVisualStyleBackColor = True
        Me.btnLogin.Visible = False
        '
        'btnlogout
        '
        Me.btnlogout.Location = New System.Drawing.Point(245, 243)
        Me.btnlogout.Name = "btnlogout"
        Me.btnlogout.Size = New System.Drawing.Size(54, 23)
        Me.btnlogout.TabIndex = 10
        Me.btnlogout.Text = "Logout"
        Me.btnlogout.UseVisualStyleBackColor = True
        Me.btnlogout.Visible = False
        '
        'lbl_CTCLStatus
        '
        Me.lbl_CTCLStatus.AutoSize = True
        Me.lbl_CTCLStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_CTCLStatus.Location = New System.Drawing.Point(22, 120)
        Me.lbl_CTCLStatus.Name = "lbl_CTCLStatus"
        Me.lbl_CTCLStatus.Size = New System.Drawing.Size(0, 13)
        Me.lbl_CTCLStatus.TabIndex = 8
        '
        'btnGetData
        '
        Me.btnGetData.Location = New System.Drawing.Point(305, 243)
        Me.btnGetData.Name = "btnGetData"
        Me.btnGetData.Size = New System.Drawing.Size(156, 23)
        Me.btnGetData.TabIndex = 12
        Me.btnGetData.Text = "Get Data"
        Me.btnGetData.UseVisualStyleBackColor = True
        Me.btnGetData.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuToolStripMenuItem, Me.DownloadToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(429, 24)
        Me.MenuStrip1.TabIndex = 13
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuToolStripMenuItem
        '
        Me.MenuToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MesaageLogToolStripMenuItem, Me.ProxyToolStripMenuItem, Me.ExitToolStripMenuItem1})
        Me.MenuToolStripMenuItem.Name = "MenuToolStripMenuItem"
        Me.MenuToolStripMenuItem.Size = New System.Drawing.Size(50, 20)
        Me.MenuToolStripMenuItem.Text = "Menu"
        '
        'MesaageLogToolStripMenuItem
        '
        Me.MesaageLogToolStripMenuItem.Name = "MesaageLogToolStripMenuItem"
        Me.MesaageLogToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.MesaageLogToolStripMenuItem.Text = "Error Log"
        '
        'ProxyToolStripMenuItem
        '
        Me.ProxyToolStripMenuItem.Name = "ProxyToolStripMenuItem"
        Me.ProxyToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.ProxyToolStripMenuItem.Text = "Proxy"
        '
        'ExitToolStripMenuItem1
        '
        Me.ExitToolStripMenuItem1.Name = "ExitToolStripMenuItem1"
        Me.ExitToolStripMenuItem1.Size = New System.Drawing.Size(122, 22)
        Me.ExitToolStripMenuItem1.Text = "Exit"
        '
        'DownloadToolStripMenuItem
        '
        Me.DownloadToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsiniToolStripMenuItem, Me.DeltaDownloadToolStripMenuItem})
        Me.DownloadToolStripMenuItem.Name = "DownloadToolStripMenuItem"
        Me.DownloadToolStripMenuItem.Size = New System.Drawing.Size(73, 20)
        Me.DownloadToolStripMenuItem.Text = "Download"
        '
        'SettingsiniToolStripMenuItem
        '
        Me.SettingsiniToolStripMenuItem.Name = "SettingsiniToolStripMenuItem"
        Me.SettingsiniToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.SettingsiniToolStripMenuItem.Text = "Settings.ini"
        '
        'DeltaDownloadToolStripMenuItem
        '
        Me.DeltaDownloadToolStripMenuItem.Name = "DeltaDownloadToolStripMenuItem"
        Me.DeltaDownloadToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.DeltaDownloadToolStripMenuItem.Text = "Delta Download"
        '
        'TMR_SENDMSGTOSERVER
        '
        Me.TMR_SENDMSGTOSERVER.Enabled = True
        Me.TMR_SENDMSGTOSERVER.Interval = 300000
        '
        'lbl_BroadCastMsg
        '
        Me.lbl_BroadCastMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_BroadCastMsg.ForeColor = System.Drawing.Color.Red
        Me.lbl_BroadCastMsg.Location = New System.Drawing.Point(12, 24)
        Me.lbl_BroadCastMsg.Name = "lbl_BroadCastMsg"
        Me.lbl_BroadCastMsg.Size = New System.Drawing.Size(405, 40)
        Me.lbl_BroadCastMsg.TabIndex = 14
        '
        'BBSIML
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(429, 136)
        Me.Controls.Add(Me.lbl_BroadCastMsg)
        Me.Controls.Add(Me.btnGetData)
        Me.Controls.Add(Me.lbl_CTCLStatus)
        Me.Controls.Add(Me.btnlogout)
        Me.Controls.Add(Me.btnLogin)
        Me.Controls.Add(Me.lbl_RemoteStatus)
        Me.Controls.Add(Me.chkBox_MessLog)
        Me.Controls.Add(Me.chkbox_ErrLog)
        Me.Controls.Add(Me.lbl_cnt)
        Me.Controls.Add(Me.lblReqCnt)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "BBSIML"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ONLINE TRADE DOWNLOAD Ver 1.6"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblReqCnt As System.Windows.Forms.Label
    Friend WithEvents lbl_cnt As System.Windows.Forms.Label
    Friend WithEvents chkbox_ErrLog As System.Windows.Forms.CheckBox
    Friend WithEvents chkBox_MessLog As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_RemoteStatus As System.Windows.Forms.Label
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents btnLogin As System.Windows.Forms.Button
    Friend WithEvents btnlogout As System.Windows.Forms.Button
    Friend WithEvents lbl_CTCLStatus As System.Windows.Forms.Label
    Friend WithEvents btnGetData As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MesaageLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TMR_SENDMSGTOSERVER As System.Windows.Forms.Timer
    Friend WithEvents lbl_BroadCastMsg As System.Windows.Forms.Label
    Friend WithEvents ExitToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DownloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsiniToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeltaDownloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProxyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
