<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.IPAddr = New System.Windows.Forms.TextBox
        Me.IPAddrLabel = New System.Windows.Forms.Label
        Me.PortLabel = New System.Windows.Forms.Label
        Me.PortNo = New System.Windows.Forms.TextBox
        Me.usrLabel = New System.Windows.Forms.Label
        Me.username = New System.Windows.Forms.TextBox
        Me.pwlabel = New System.Windows.Forms.Label
        Me.password = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(47, 105)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(168, 26)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Connect"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(6, 137)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(278, 235)
        Me.TextBox1.TabIndex = 1
        '
        'IPAddr
        '
        Me.IPAddr.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IPAddr.Location = New System.Drawing.Point(67, 21)
        Me.IPAddr.Name = "IPAddr"
        Me.IPAddr.Size = New System.Drawing.Size(116, 23)
        Me.IPAddr.TabIndex = 2
        Me.IPAddr.Text = "192.168.1.5"
        '
        'IPAddrLabel
        '
        Me.IPAddrLabel.AutoSize = True
        Me.IPAddrLabel.Location = New System.Drawing.Point(3, 24)
        Me.IPAddrLabel.Name = "IPAddrLabel"
        Me.IPAddrLabel.Size = New System.Drawing.Size(58, 13)
        Me.IPAddrLabel.TabIndex = 3
        Me.IPAddrLabel.Text = "IP Address"
        '
        'PortLabel
        '
        Me.PortLabel.AutoSize = True
        Me.PortLabel.Location = New System.Drawing.Point(189, 24)
        Me.PortLabel.Name = "PortLabel"
        Me.PortLabel.Size = New System.Drawing.Size(26, 13)
        Me.PortLabel.TabIndex = 4
        Me.PortLabel.Text = "Port"
        '
        'PortNo
        '
        Me.PortNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PortNo.Location = New System.Drawing.Point(223, 20)
        Me.PortNo.Name = "PortNo"
        Me.PortNo.Size = New System.Drawing.Size(49, 23)
        Me.PortNo.TabIndex = 5
        Me.PortNo.Text = "9080"
        '
        'usrLabel
        '
        Me.usrLabel.AutoSize = True
        Me.usrLabel.Location = New System.Drawing.Point(1, 52)
        Me.usrLabel.Name = "usrLabel"
        Me.usrLabel.Size = New System.Drawing.Size(55, 13)
        Me.usrLabel.TabIndex = 7
        Me.usrLabel.Text = "Username"
        '
        'username
        '
        Me.username.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.username.Location = New System.Drawing.Point(67, 50)
        Me.username.Name = "username"
        Me.username.Size = New System.Drawing.Size(116, 23)
        Me.username.TabIndex = 6
        Me.username.Text = "samples"
        '
        'pwlabel
        '
        Me.pwlabel.AutoSize = True
        Me.pwlabel.Location = New System.Drawing.Point(3, 81)
        Me.pwlabel.Name = "pwlabel"
        Me.pwlabel.Size = New System.Drawing.Size(53, 13)
        Me.pwlabel.TabIndex = 9
        Me.pwlabel.Text = "Password"
        '
        'password
        '
        Me.password.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.password.Location = New System.Drawing.Point(67, 76)
        Me.password.Name = "password"
        Me.password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.password.Size = New System.Drawing.Size(116, 23)
        Me.password.TabIndex = 8
        Me.password.Text = "1234"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(288, 375)
        Me.Controls.Add(Me.pwlabel)
        Me.Controls.Add(Me.password)
        Me.Controls.Add(Me.usrLabel)
        Me.Controls.Add(Me.username)
        Me.Controls.Add(Me.PortNo)
        Me.Controls.Add(Me.PortLabel)
        Me.Controls.Add(Me.IPAddrLabel)
        Me.Controls.Add(Me.IPAddr)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents IPAddr As System.Windows.Forms.TextBox
    Friend WithEvents IPAddrLabel As System.Windows.Forms.Label
    Friend WithEvents PortLabel As System.Windows.Forms.Label
    Friend WithEvents PortNo As System.Windows.Forms.TextBox
    Friend WithEvents usrLabel As System.Windows.Forms.Label
    Friend WithEvents username As System.Windows.Forms.TextBox
    Friend WithEvents pwlabel As System.Windows.Forms.Label
    Friend WithEvents password As System.Windows.Forms.TextBox

End Class
