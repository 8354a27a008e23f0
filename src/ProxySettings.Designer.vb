<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProxySettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txt_PUserName = New System.Windows.Forms.TextBox()
        Me.txt_PPassword = New System.Windows.Forms.TextBox()
        Me.txt_RemoteURL = New System.Windows.Forms.TextBox()
        Me.txt_PServerIP = New System.Windows.Forms.TextBox()
        Me.txt_PPort = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.txtdomainname = New System.Windows.Forms.TextBox()
        Me.lbl_domainname = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(45, 206)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(103, 23)
        Me.Button1.TabIndex = 13
        Me.Button1.Text = "Create Proxy"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Proxy Username"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 95)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Proxy Pasword"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Remote URL"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 153)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Proxy Server IP"
        '
        'txt_PUserName
        '
        Me.txt_PUserName.Location = New System.Drawing.Point(107, 63)
        Me.txt_PUserName.MaxLength = 20
        Me.txt_PUserName.Name = "txt_PUserName"
        Me.txt_PUserName.Size = New System.Drawing.Size(176, 20)
        Me.txt_PUserName.TabIndex = 4
        '
        'txt_PPassword
        '
        Me.txt_PPassword.Location = New System.Drawing.Point(107, 91)
        Me.txt_PPassword.MaxLength = 20
        Me.txt_PPassword.Name = "txt_PPassword"
        Me.txt_PPassword.Size = New System.Drawing.Size(176, 20)
        Me.txt_PPassword.TabIndex = 6
        '
        'txt_RemoteURL
        '
        Me.txt_RemoteURL.Location = New System.Drawing.Point(107, 119)
        Me.txt_RemoteURL.MaxLength = 255
        Me.txt_RemoteURL.Name = "txt_RemoteURL"
        Me.txt_RemoteURL.Size = New System.Drawing.Size(176, 20)
        Me.txt_RemoteURL.TabIndex = 8
        '
        'txt_PServerIP
        '
        Me.txt_PServerIP.Location = New System.Drawing.Point(107, 147)
        Me.txt_PServerIP.MaxLength = 50
        Me.txt_PServerIP.Name = "txt_PServerIP"
        Me.txt_PServerIP.Size = New System.Drawing.Size(176, 20)
        Me.txt_PServerIP.TabIndex = 10
        '
        'txt_PPort
        '
        Me.txt_PPort.Location = New System.Drawing.Point(107, 175)
        Me.txt_PPort.MaxLength = 5
        Me.txt_PPort.Name = "txt_PPort"
        Me.txt_PPort.Size = New System.Drawing.Size(176, 20)
        Me.txt_PPort.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 182)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(55, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Proxy Port"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtdomainname)
        Me.GroupBox1.Controls.Add(Me.lbl_domainname)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.txt_PUserName)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txt_PPort)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txt_PServerIP)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txt_RemoteURL)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txt_PPassword)
        Me.GroupBox1.Location = New System.Drawing.Point(18, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(316, 261)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Proxy Settings"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(154, 206)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(103, 23)
        Me.Button2.TabIndex = 14
        Me.Button2.Text = "Close"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txtdomainname
        '
        Me.txtdomainname.Location = New System.Drawing.Point(107, 34)
        Me.txtdomainname.MaxLength = 20
        Me.txtdomainname.Name = "txtdomainname"
        Me.txtdomainname.Size = New System.Drawing.Size(176, 20)
        Me.txtdomainname.TabIndex = 2
        '
        'lbl_domainname
        '
        Me.lbl_domainname.AutoSize = True
        Me.lbl_domainname.Location = New System.Drawing.Point(17, 37)
        Me.lbl_domainname.Name = "lbl_domainname"
        Me.lbl_domainname.Size = New System.Drawing.Size(74, 13)
        Me.lbl_domainname.TabIndex = 1
        Me.lbl_domainname.Text = "Domain Name"
        '
        'ProxySettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(337, 280)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ProxySettings"
        Me.Text = "ProxySettings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_PUserName As System.Windows.Forms.TextBox
    Friend WithEvents txt_PPassword As System.Windows.Forms.TextBox
    Friend WithEvents txt_RemoteURL As System.Windows.Forms.TextBox
    Friend WithEvents txt_PServerIP As System.Windows.Forms.TextBox
    Friend WithEvents txt_PPort As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents txtdomainname As System.Windows.Forms.TextBox
    Friend WithEvents lbl_domainname As System.Windows.Forms.Label
End Class
