<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.dgvAccounts = New System.Windows.Forms.DataGridView
        Me.JobNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ServerNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DatabaseNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DBAccountNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnRun = New System.Windows.Forms.Button
        Me.btnFTPServers = New System.Windows.Forms.Button
        Me.btnDBUserAccounts = New System.Windows.Forms.Button
        Me.btnDBUserAccount = New System.Windows.Forms.Button
        Me.btnDUD = New System.Windows.Forms.Button
        Me.prgRun = New System.Windows.Forms.ProgressBar
        Me.lblStatus = New System.Windows.Forms.Label
        CType(Me.dgvAccounts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvAccounts
        '
        Me.dgvAccounts.AllowUserToAddRows = False
        Me.dgvAccounts.AllowUserToDeleteRows = False
        Me.dgvAccounts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAccounts.AutoGenerateColumns = False
        Me.dgvAccounts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAccounts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.JobNameColumn, Me.ServerNameColumn, Me.DatabaseNameColumn, Me.DBAccountNameColumn})
        Me.dgvAccounts.Location = New System.Drawing.Point(12, 12)
        Me.dgvAccounts.MultiSelect = False
        Me.dgvAccounts.Name = "dgvAccounts"
        Me.dgvAccounts.ReadOnly = True
        Me.dgvAccounts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvAccounts.Size = New System.Drawing.Size(560, 220)
        Me.dgvAccounts.TabIndex = 0
        '
        'JobNameColumn
        '
        Me.JobNameColumn.DataPropertyName = "JobName"
        Me.JobNameColumn.HeaderText = "Job"
        Me.JobNameColumn.Name = "JobNameColumn"
        Me.JobNameColumn.ReadOnly = True
        '
        'ServerNameColumn
        '
        Me.ServerNameColumn.DataPropertyName = "ServerName"
        Me.ServerNameColumn.HeaderText = "Server"
        Me.ServerNameColumn.Name = "ServerNameColumn"
        Me.ServerNameColumn.ReadOnly = True
        '
        'DatabaseNameColumn
        '
        Me.DatabaseNameColumn.DataPropertyName = "DatabaseName"
        Me.DatabaseNameColumn.HeaderText = "Database"
        Me.DatabaseNameColumn.Name = "DatabaseNameColumn"
        Me.DatabaseNameColumn.ReadOnly = True
        '
        'DBAccountNameColumn
        '
        Me.DBAccountNameColumn.DataPropertyName = "DBAccountName"
        Me.DBAccountNameColumn.HeaderText = "Account"
        Me.DBAccountNameColumn.Name = "DBAccountNameColumn"
        Me.DBAccountNameColumn.ReadOnly = True
        '
        'btnRun
        '
        Me.btnRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRun.Location = New System.Drawing.Point(12, 244)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(75, 23)
        Me.btnRun.TabIndex = 1
        Me.btnRun.Text = "Run"
        '
        'btnFTPServers
        '
        Me.btnFTPServers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFTPServers.Location = New System.Drawing.Point(102, 244)
        Me.btnFTPServers.Name = "btnFTPServers"
        Me.btnFTPServers.Size = New System.Drawing.Size(105, 23)
        Me.btnFTPServers.TabIndex = 2
        Me.btnFTPServers.Text = "FTP servers..."
        '
        'btnDBUserAccounts
        '
        Me.btnDBUserAccounts.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDBUserAccounts.Location = New System.Drawing.Point(213, 244)
        Me.btnDBUserAccounts.Name = "btnDBUserAccounts"
        Me.btnDBUserAccounts.Size = New System.Drawing.Size(115, 23)
        Me.btnDBUserAccounts.TabIndex = 3
        Me.btnDBUserAccounts.Text = "DB user accounts..."
        '
        'btnDBUserAccount
        '
        Me.btnDBUserAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDBUserAccount.Location = New System.Drawing.Point(334, 244)
        Me.btnDBUserAccount.Name = "btnDBUserAccount"
        Me.btnDBUserAccount.Size = New System.Drawing.Size(115, 23)
        Me.btnDBUserAccount.TabIndex = 4
        Me.btnDBUserAccount.Text = "DB user account..."
        '
        'btnDUD
        '
        Me.btnDUD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDUD.Location = New System.Drawing.Point(455, 244)
        Me.btnDUD.Name = "btnDUD"
        Me.btnDUD.Size = New System.Drawing.Size(105, 23)
        Me.btnDUD.TabIndex = 5
        Me.btnDUD.Text = "Account list..."
        '
        'prgRun
        '
        Me.prgRun.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgRun.Location = New System.Drawing.Point(12, 279)
        Me.prgRun.Maximum = 20
        Me.prgRun.Name = "prgRun"
        Me.prgRun.Size = New System.Drawing.Size(560, 18)
        Me.prgRun.Step = 1
        Me.prgRun.TabIndex = 6
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Location = New System.Drawing.Point(12, 304)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(560, 18)
        Me.lblStatus.TabIndex = 7
        Me.lblStatus.Text = "Pick an account and press Run."
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 331)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.prgRun)
        Me.Controls.Add(Me.btnDUD)
        Me.Controls.Add(Me.btnDBUserAccount)
        Me.Controls.Add(Me.btnDBUserAccounts)
        Me.Controls.Add(Me.btnFTPServers)
        Me.Controls.Add(Me.btnRun)
        Me.Controls.Add(Me.dgvAccounts)
        Me.Name = "MainForm"
        Me.Text = "Job Start"
        CType(Me.dgvAccounts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvAccounts As System.Windows.Forms.DataGridView
    Friend WithEvents JobNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ServerNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DatabaseNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DBAccountNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents btnFTPServers As System.Windows.Forms.Button
    Friend WithEvents btnDBUserAccounts As System.Windows.Forms.Button
    Friend WithEvents btnDBUserAccount As System.Windows.Forms.Button
    Friend WithEvents btnDUD As System.Windows.Forms.Button
    Friend WithEvents prgRun As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.Label
End Class
