<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtLDAPPath = New System.Windows.Forms.TextBox()
        Me.cmbSyncInt = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.btnStartSync = New System.Windows.Forms.Button()
        Me.txtSyncStatus = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtErr = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActivityLoggerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblCountdown = New System.Windows.Forms.Label()
        Me.btnExportToExcel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.bgWorker = New System.ComponentModel.BackgroundWorker()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btnStopSearch = New System.Windows.Forms.Button()
        Me.bgWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.pg1perc = New System.Windows.Forms.Label()
        Me.pb2perc = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Directory Path (required): "
        '
        'txtLDAPPath
        '
        Me.txtLDAPPath.Location = New System.Drawing.Point(162, 101)
        Me.txtLDAPPath.Name = "txtLDAPPath"
        Me.txtLDAPPath.Size = New System.Drawing.Size(278, 20)
        Me.txtLDAPPath.TabIndex = 3
        '
        'cmbSyncInt
        '
        Me.cmbSyncInt.FormattingEnabled = True
        Me.cmbSyncInt.Items.AddRange(New Object() {"Every 24 hours", "Every 12 hours", "Every 6 hours"})
        Me.cmbSyncInt.Location = New System.Drawing.Point(840, 153)
        Me.cmbSyncInt.Name = "cmbSyncInt"
        Me.cmbSyncInt.Size = New System.Drawing.Size(119, 21)
        Me.cmbSyncInt.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(762, 156)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Sync Interval:"
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(446, 99)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(101, 23)
        Me.btnSearch.TabIndex = 4
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'btnStartSync
        '
        Me.btnStartSync.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStartSync.Location = New System.Drawing.Point(765, 195)
        Me.btnStartSync.Name = "btnStartSync"
        Me.btnStartSync.Size = New System.Drawing.Size(194, 45)
        Me.btnStartSync.TabIndex = 7
        Me.btnStartSync.Text = "ii"
        Me.btnStartSync.UseVisualStyleBackColor = True
        '
        'txtSyncStatus
        '
        Me.txtSyncStatus.ForeColor = System.Drawing.Color.Black
        Me.txtSyncStatus.Location = New System.Drawing.Point(765, 309)
        Me.txtSyncStatus.Multiline = True
        Me.txtSyncStatus.Name = "txtSyncStatus"
        Me.txtSyncStatus.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSyncStatus.Size = New System.Drawing.Size(194, 157)
        Me.txtSyncStatus.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(762, 284)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Sync Status: "
        '
        'txtErr
        '
        Me.txtErr.BackColor = System.Drawing.SystemColors.MenuBar
        Me.txtErr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtErr.ForeColor = System.Drawing.Color.Red
        Me.txtErr.Location = New System.Drawing.Point(162, 516)
        Me.txtErr.Multiline = True
        Me.txtErr.Name = "txtErr"
        Me.txtErr.ReadOnly = True
        Me.txtErr.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtErr.Size = New System.Drawing.Size(797, 40)
        Me.txtErr.TabIndex = 10
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(978, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem, Me.ActivityLoggerToolStripMenuItem, Me.QuitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.SettingsToolStripMenuItem.Text = "Settings"
        '
        'ActivityLoggerToolStripMenuItem
        '
        Me.ActivityLoggerToolStripMenuItem.Name = "ActivityLoggerToolStripMenuItem"
        Me.ActivityLoggerToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.ActivityLoggerToolStripMenuItem.Text = "Activity Logger"
        '
        'QuitToolStripMenuItem
        '
        Me.QuitToolStripMenuItem.Name = "QuitToolStripMenuItem"
        Me.QuitToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.QuitToolStripMenuItem.Text = "Quit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(162, 75)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(278, 20)
        Me.txtPassword.TabIndex = 2
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(162, 49)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(278, 20)
        Me.txtUsername.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(121, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Domain UPN (optional): "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Domain Password (optional): "
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.MenuBar
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(15, 153)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(721, 313)
        Me.DataGridView1.TabIndex = 16
        '
        'Timer1
        '
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(762, 258)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(62, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Next Sync: "
        '
        'lblCountdown
        '
        Me.lblCountdown.AutoSize = True
        Me.lblCountdown.Location = New System.Drawing.Point(837, 258)
        Me.lblCountdown.Name = "lblCountdown"
        Me.lblCountdown.Size = New System.Drawing.Size(49, 13)
        Me.lblCountdown.TabIndex = 18
        Me.lblCountdown.Text = "00:00:00"
        '
        'btnExportToExcel
        '
        Me.btnExportToExcel.Location = New System.Drawing.Point(15, 516)
        Me.btnExportToExcel.Name = "btnExportToExcel"
        Me.btnExportToExcel.Size = New System.Drawing.Size(141, 23)
        Me.btnExportToExcel.TabIndex = 19
        Me.btnExportToExcel.Text = "Export to Excel"
        Me.btnExportToExcel.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.ToolTipTitle = "NOTE:"
        '
        'bgWorker
        '
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(15, 472)
        Me.ProgressBar1.Maximum = 20000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(698, 23)
        Me.ProgressBar1.TabIndex = 20
        '
        'btnStopSearch
        '
        Me.btnStopSearch.Location = New System.Drawing.Point(446, 99)
        Me.btnStopSearch.Name = "btnStopSearch"
        Me.btnStopSearch.Size = New System.Drawing.Size(101, 23)
        Me.btnStopSearch.TabIndex = 21
        Me.btnStopSearch.Text = "Stop Search"
        Me.btnStopSearch.UseVisualStyleBackColor = True
        '
        'bgWorker2
        '
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(765, 472)
        Me.ProgressBar2.Maximum = 20000
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(174, 23)
        Me.ProgressBar2.TabIndex = 22
        '
        'pg1perc
        '
        Me.pg1perc.AutoSize = True
        Me.pg1perc.Location = New System.Drawing.Point(719, 481)
        Me.pg1perc.Name = "pg1perc"
        Me.pg1perc.Size = New System.Drawing.Size(17, 13)
        Me.pg1perc.TabIndex = 23
        Me.pg1perc.Text = "zz"
        '
        'pb2perc
        '
        Me.pb2perc.AutoSize = True
        Me.pb2perc.Location = New System.Drawing.Point(942, 481)
        Me.pb2perc.Name = "pb2perc"
        Me.pb2perc.Size = New System.Drawing.Size(17, 13)
        Me.pb2perc.TabIndex = 24
        Me.pb2perc.Text = "zz"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(978, 568)
        Me.Controls.Add(Me.pb2perc)
        Me.Controls.Add(Me.pg1perc)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.btnStopSearch)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnExportToExcel)
        Me.Controls.Add(Me.lblCountdown)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtUsername)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtErr)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtSyncStatus)
        Me.Controls.Add(Me.btnStartSync)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbSyncInt)
        Me.Controls.Add(Me.txtLDAPPath)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Main"
        Me.Text = "GarmeLix LDAP Sync Tool"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents txtLDAPPath As TextBox
    Friend WithEvents cmbSyncInt As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents btnSearch As Button
    Friend WithEvents btnStartSync As Button
    Friend WithEvents txtSyncStatus As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtErr As TextBox
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SettingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents QuitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents txtUsername As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents ActivityLoggerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Label6 As Label
    Friend WithEvents lblCountdown As Label
    Friend WithEvents btnExportToExcel As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents bgWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents btnStopSearch As Button
    Friend WithEvents bgWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProgressBar2 As ProgressBar
    Friend WithEvents pg1perc As Label
    Friend WithEvents pb2perc As Label
End Class
