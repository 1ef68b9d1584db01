<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Settings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Settings))
        Me.txtEntityID = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtEntityKey = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.txtErr = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtLDAPPath = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DefaultRole = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SendEmail = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cmbUserNo = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.cmbUL4 = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cmbUL3 = New System.Windows.Forms.ComboBox()
        Me.lblUL2 = New System.Windows.Forms.Label()
        Me.cmbUL2 = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cmbUL1 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmbPhone = New System.Windows.Forms.ComboBox()
        Me.cmbEmail = New System.Windows.Forms.ComboBox()
        Me.cmbFullName = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkNoGroupMapping = New System.Windows.Forms.CheckBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtEntityID
        '
        Me.txtEntityID.Location = New System.Drawing.Point(153, 67)
        Me.txtEntityID.Name = "txtEntityID"
        Me.txtEntityID.Size = New System.Drawing.Size(100, 20)
        Me.txtEntityID.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "GarmeLix Org ID:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(126, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "GarmeLix Org API Key: "
        '
        'txtEntityKey
        '
        Me.txtEntityKey.Location = New System.Drawing.Point(153, 93)
        Me.txtEntityKey.Name = "txtEntityKey"
        Me.txtEntityKey.Size = New System.Drawing.Size(302, 20)
        Me.txtEntityKey.TabIndex = 3
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 401)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'txtErr
        '
        Me.txtErr.BackColor = System.Drawing.SystemColors.Menu
        Me.txtErr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtErr.Location = New System.Drawing.Point(94, 390)
        Me.txtErr.Multiline = True
        Me.txtErr.Name = "txtErr"
        Me.txtErr.Size = New System.Drawing.Size(548, 34)
        Me.txtErr.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(30, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Domain Password (optional): "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(30, 62)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(121, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Domain UPN (optional): "
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(214, 59)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(278, 20)
        Me.txtUsername.TabIndex = 17
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(214, 85)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(278, 20)
        Me.txtPassword.TabIndex = 18
        '
        'txtLDAPPath
        '
        Me.txtLDAPPath.Location = New System.Drawing.Point(214, 111)
        Me.txtLDAPPath.Name = "txtLDAPPath"
        Me.txtLDAPPath.Size = New System.Drawing.Size(278, 20)
        Me.txtLDAPPath.TabIndex = 19
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 114)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(127, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Directory Path (required): "
        '
        'DefaultRole
        '
        Me.DefaultRole.FormattingEnabled = True
        Me.DefaultRole.Items.AddRange(New Object() {"-- Select a Role --", "UL1", "UL2", "UL3", "UL4", "UL5"})
        Me.DefaultRole.Location = New System.Drawing.Point(153, 190)
        Me.DefaultRole.Name = "DefaultRole"
        Me.DefaultRole.Size = New System.Drawing.Size(156, 21)
        Me.DefaultRole.TabIndex = 22
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(26, 193)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 13)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "Default Role:"
        '
        'SendEmail
        '
        Me.SendEmail.FormattingEnabled = True
        Me.SendEmail.Items.AddRange(New Object() {"-- Select Option --", "No", "Yes"})
        Me.SendEmail.Location = New System.Drawing.Point(153, 217)
        Me.SendEmail.Name = "SendEmail"
        Me.SendEmail.Size = New System.Drawing.Size(156, 21)
        Me.SendEmail.TabIndex = 24
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(26, 220)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(114, 13)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Send Welcome Email: "
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(634, 372)
        Me.TabControl1.TabIndex = 26
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.txtEntityID)
        Me.TabPage1.Controls.Add(Me.SendEmail)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.DefaultRole)
        Me.TabPage1.Controls.Add(Me.txtEntityKey)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(626, 346)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "GarmeLix"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(25, 154)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(164, 20)
        Me.Label18.TabIndex = 27
        Me.Label18.Text = "GarmeLix Options"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(25, 26)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(241, 20)
        Me.Label17.TabIndex = 26
        Me.Label17.Text = "GarmeLix Org Identification"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.chkNoGroupMapping)
        Me.TabPage2.Controls.Add(Me.cmbUserNo)
        Me.TabPage2.Controls.Add(Me.Label19)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.Label16)
        Me.TabPage2.Controls.Add(Me.cmbUL4)
        Me.TabPage2.Controls.Add(Me.Label15)
        Me.TabPage2.Controls.Add(Me.cmbUL3)
        Me.TabPage2.Controls.Add(Me.lblUL2)
        Me.TabPage2.Controls.Add(Me.cmbUL2)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.cmbUL1)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.cmbPhone)
        Me.TabPage2.Controls.Add(Me.cmbEmail)
        Me.TabPage2.Controls.Add(Me.cmbFullName)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.txtLDAPPath)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.txtPassword)
        Me.TabPage2.Controls.Add(Me.txtUsername)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(626, 346)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "LDAP"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cmbUserNo
        '
        Me.cmbUserNo.FormattingEnabled = True
        Me.cmbUserNo.Items.AddRange(New Object() {"Employee Number", "Employee ID", "-- Select Attribute --"})
        Me.cmbUserNo.Location = New System.Drawing.Point(128, 309)
        Me.cmbUserNo.Name = "cmbUserNo"
        Me.cmbUserNo.Size = New System.Drawing.Size(177, 21)
        Me.cmbUserNo.TabIndex = 48
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(30, 312)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(72, 13)
        Me.Label19.TabIndex = 47
        Me.Label19.Text = "User Number:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(29, 24)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(177, 20)
        Me.Label14.TabIndex = 46
        Me.Label14.Text = "Directory Credentials"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(382, 312)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(27, 13)
        Me.Label16.TabIndex = 45
        Me.Label16.Text = "UL4"
        '
        'cmbUL4
        '
        Me.cmbUL4.FormattingEnabled = True
        Me.cmbUL4.Items.AddRange(New Object() {"-- Select Group --"})
        Me.cmbUL4.Location = New System.Drawing.Point(415, 309)
        Me.cmbUL4.Name = "cmbUL4"
        Me.cmbUL4.Size = New System.Drawing.Size(145, 21)
        Me.cmbUL4.TabIndex = 44
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(382, 285)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(27, 13)
        Me.Label15.TabIndex = 43
        Me.Label15.Text = "UL3"
        '
        'cmbUL3
        '
        Me.cmbUL3.FormattingEnabled = True
        Me.cmbUL3.Items.AddRange(New Object() {"-- Select Group --"})
        Me.cmbUL3.Location = New System.Drawing.Point(415, 282)
        Me.cmbUL3.Name = "cmbUL3"
        Me.cmbUL3.Size = New System.Drawing.Size(145, 21)
        Me.cmbUL3.TabIndex = 42
        '
        'lblUL2
        '
        Me.lblUL2.AutoSize = True
        Me.lblUL2.Location = New System.Drawing.Point(382, 258)
        Me.lblUL2.Name = "lblUL2"
        Me.lblUL2.Size = New System.Drawing.Size(27, 13)
        Me.lblUL2.TabIndex = 41
        Me.lblUL2.Text = "UL2"
        '
        'cmbUL2
        '
        Me.cmbUL2.FormattingEnabled = True
        Me.cmbUL2.Items.AddRange(New Object() {"-- Select Group --"})
        Me.cmbUL2.Location = New System.Drawing.Point(415, 255)
        Me.cmbUL2.Name = "cmbUL2"
        Me.cmbUL2.Size = New System.Drawing.Size(145, 21)
        Me.cmbUL2.TabIndex = 40
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(382, 231)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(27, 13)
        Me.Label13.TabIndex = 39
        Me.Label13.Text = "UL1"
        '
        'cmbUL1
        '
        Me.cmbUL1.FormattingEnabled = True
        Me.cmbUL1.Items.AddRange(New Object() {"-- Select Group --"})
        Me.cmbUL1.Location = New System.Drawing.Point(415, 228)
        Me.cmbUL1.Name = "cmbUL1"
        Me.cmbUL1.Size = New System.Drawing.Size(145, 21)
        Me.cmbUL1.TabIndex = 38
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(373, 174)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(217, 20)
        Me.Label12.TabIndex = 37
        Me.Label12.Text = "User Role Group Mapping"
        '
        'cmbPhone
        '
        Me.cmbPhone.FormattingEnabled = True
        Me.cmbPhone.Items.AddRange(New Object() {"Telephone Number", "Telephone Number (Other)", "Home", "Home (Other)", "Mobile", "Mobile (Other)", "IP Phone", "IP Phone (Other)", "-- Select Attribute --"})
        Me.cmbPhone.Location = New System.Drawing.Point(128, 282)
        Me.cmbPhone.Name = "cmbPhone"
        Me.cmbPhone.Size = New System.Drawing.Size(177, 21)
        Me.cmbPhone.TabIndex = 36
        '
        'cmbEmail
        '
        Me.cmbEmail.FormattingEnabled = True
        Me.cmbEmail.Items.AddRange(New Object() {"E-mail Address", "E-mail Address (Proxy)", "-- Select Attribute --"})
        Me.cmbEmail.Location = New System.Drawing.Point(128, 255)
        Me.cmbEmail.Name = "cmbEmail"
        Me.cmbEmail.Size = New System.Drawing.Size(177, 21)
        Me.cmbEmail.TabIndex = 35
        '
        'cmbFullName
        '
        Me.cmbFullName.FormattingEnabled = True
        Me.cmbFullName.Items.AddRange(New Object() {"Display Name", "Common Name", "-- Select Attribute --"})
        Me.cmbFullName.Location = New System.Drawing.Point(128, 228)
        Me.cmbFullName.Name = "cmbFullName"
        Me.cmbFullName.Size = New System.Drawing.Size(177, 21)
        Me.cmbFullName.TabIndex = 34
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(30, 285)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(98, 13)
        Me.Label11.TabIndex = 33
        Me.Label11.Text = "Mobile Telephone: "
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(30, 258)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(76, 13)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "Email Address:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(30, 231)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 13)
        Me.Label9.TabIndex = 31
        Me.Label9.Text = "Full Name:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(29, 175)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(195, 20)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "User Attribute Mapping"
        '
        'chkNoGroupMapping
        '
        Me.chkNoGroupMapping.AutoSize = True
        Me.chkNoGroupMapping.Location = New System.Drawing.Point(377, 197)
        Me.chkNoGroupMapping.Name = "chkNoGroupMapping"
        Me.chkNoGroupMapping.Size = New System.Drawing.Size(219, 17)
        Me.chkNoGroupMapping.TabIndex = 49
        Me.chkNoGroupMapping.Text = "Check this box to not use group mapping"
        Me.chkNoGroupMapping.UseVisualStyleBackColor = True
        '
        'Settings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(660, 439)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.txtErr)
        Me.Controls.Add(Me.btnSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Settings"
        Me.Text = "Settings"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtEntityID As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtEntityKey As TextBox
    Friend WithEvents btnSave As Button
    Friend WithEvents txtErr As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtUsername As TextBox
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents txtLDAPPath As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents DefaultRole As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents SendEmail As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents cmbPhone As ComboBox
    Friend WithEvents cmbEmail As ComboBox
    Friend WithEvents cmbFullName As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents cmbUL1 As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents cmbUL4 As ComboBox
    Friend WithEvents Label15 As Label
    Friend WithEvents cmbUL3 As ComboBox
    Friend WithEvents lblUL2 As Label
    Friend WithEvents cmbUL2 As ComboBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents cmbUserNo As ComboBox
    Friend WithEvents Label19 As Label
    Friend WithEvents chkNoGroupMapping As CheckBox
End Class
