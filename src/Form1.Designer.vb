<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container
        Me.BtnSend = New System.Windows.Forms.Button
        Me.TxtUserList = New System.Windows.Forms.TextBox
        Me.TxtMessage = New System.Windows.Forms.TextBox
        Me.TxtChat = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TxtPort = New System.Windows.Forms.TextBox
        Me.TxtIp = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.BtnConnect = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TxtUserName = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'BtnSend
        '
        Me.BtnSend.Location = New System.Drawing.Point(415, 273)
        Me.BtnSend.Name = "BtnSend"
        Me.BtnSend.Size = New System.Drawing.Size(70, 35)
        Me.BtnSend.TabIndex = 10
        Me.BtnSend.Text = "Send"
        Me.BtnSend.UseVisualStyleBackColor = True
        '
        'TxtUserList
        '
        Me.TxtUserList.Location = New System.Drawing.Point(493, 41)
        Me.TxtUserList.Multiline = True
        Me.TxtUserList.Name = "TxtUserList"
        Me.TxtUserList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtUserList.Size = New System.Drawing.Size(121, 267)
        Me.TxtUserList.TabIndex = 9
        '
        'TxtMessage
        '
        Me.TxtMessage.Location = New System.Drawing.Point(12, 238)
        Me.TxtMessage.Multiline = True
        Me.TxtMessage.Name = "TxtMessage"
        Me.TxtMessage.Size = New System.Drawing.Size(397, 70)
        Me.TxtMessage.TabIndex = 8
        '
        'TxtChat
        '
        Me.TxtChat.Location = New System.Drawing.Point(12, 41)
        Me.TxtChat.Multiline = True
        Me.TxtChat.Name = "TxtChat"
        Me.TxtChat.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TxtChat.Size = New System.Drawing.Size(475, 191)
        Me.TxtChat.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(461, 372)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(26, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Port"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(461, 346)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "IP"
        '
        'TxtPort
        '
        Me.TxtPort.Location = New System.Drawing.Point(511, 372)
        Me.TxtPort.Name = "TxtPort"
        Me.TxtPort.Size = New System.Drawing.Size(100, 20)
        Me.TxtPort.TabIndex = 12
        Me.TxtPort.Text = "45000"
        '
        'TxtIp
        '
        Me.TxtIp.Location = New System.Drawing.Point(511, 346)
        Me.TxtIp.Name = "TxtIp"
        Me.TxtIp.Size = New System.Drawing.Size(100, 20)
        Me.TxtIp.TabIndex = 11
        Me.TxtIp.Text = "192.168.1.100"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Chat Text"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(533, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Users"
        '
        'BtnConnect
        '
        Me.BtnConnect.Location = New System.Drawing.Point(520, 315)
        Me.BtnConnect.Name = "BtnConnect"
        Me.BtnConnect.Size = New System.Drawing.Size(94, 25)
        Me.BtnConnect.TabIndex = 17
        Me.BtnConnect.Text = "Connect"
        Me.BtnConnect.UseVisualStyleBackColor = True
        '
        'TxtUserName
        '
        Me.TxtUserName.Location = New System.Drawing.Point(280, 12)
        Me.TxtUserName.Name = "TxtUserName"
        Me.TxtUserName.Size = New System.Drawing.Size(145, 20)
        Me.TxtUserName.TabIndex = 18
        Me.TxtUserName.Text = "UnNamed"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(239, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Name"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 397)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxtUserName)
        Me.Controls.Add(Me.BtnConnect)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TxtPort)
        Me.Controls.Add(Me.TxtIp)
        Me.Controls.Add(Me.BtnSend)
        Me.Controls.Add(Me.TxtUserList)
        Me.Controls.Add(Me.TxtMessage)
        Me.Controls.Add(Me.TxtChat)
        Me.Name = "Form1"
        Me.Text = "Client"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnSend As System.Windows.Forms.Button
    Friend WithEvents TxtUserList As System.Windows.Forms.TextBox
    Friend WithEvents TxtMessage As System.Windows.Forms.TextBox
    Friend WithEvents TxtChat As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtPort As System.Windows.Forms.TextBox
    Friend WithEvents TxtIp As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnConnect As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TxtUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
