<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FTPServer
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
        Me.components = New System.ComponentModel.Container
        Me.dgvFTPServer = New System.Windows.Forms.DataGridView
        Me.FTPServerListBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnInsert = New System.Windows.Forms.Button
        Me.FTPServerListBindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.FTPServerIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.AppIdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ServerIdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FTPHostCommonNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FTPHostFullNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FTPHostSuffixDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FTPLocationSubDirectoryDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FTPUserNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FTPUserPasswordDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.FTPSecurity1DataGridViewImageColumn = New System.Windows.Forms.DataGridViewImageColumn
        Me.FTPSecurity2DataGridViewImageColumn = New System.Windows.Forms.DataGridViewImageColumn
        Me.FTPSecurity3DataGridViewImageColumn = New System.Windows.Forms.DataGridViewImageColumn
        Me.FTPSecurity4DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgvFTPServer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FTPServerListBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FTPServerListBindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvFTPServer
        '
        Me.dgvFTPServer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFTPServer.AutoGenerateColumns = False
        Me.dgvFTPServer.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvFTPServer.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFTPServer.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FTPServerIDDataGridViewTextBoxColumn, Me.AppIdDataGridViewTextBoxColumn, Me.ServerIdDataGridViewTextBoxColumn, Me.FTPHostCommonNameDataGridViewTextBoxColumn, Me.FTPHostFullNameDataGridViewTextBoxColumn, Me.FTPHostSuffixDataGridViewTextBoxColumn, Me.FTPLocationSubDirectoryDataGridViewTextBoxColumn, Me.FTPUserNameDataGridViewTextBoxColumn, Me.FTPUserPasswordDataGridViewTextBoxColumn, Me.FTPSecurity1DataGridViewImageColumn, Me.FTPSecurity2DataGridViewImageColumn, Me.FTPSecurity3DataGridViewImageColumn, Me.FTPSecurity4DataGridViewTextBoxColumn})
        Me.dgvFTPServer.DataBindings.Add(New System.Windows.Forms.Binding("DataSource", Me.FTPServerListBindingSource, "FTPServerID", True))
        Me.dgvFTPServer.DataSource = Me.FTPServerListBindingSource
        Me.dgvFTPServer.Location = New System.Drawing.Point(13, 13)
        Me.dgvFTPServer.Name = "dgvFTPServer"
        Me.dgvFTPServer.Size = New System.Drawing.Size(867, 247)
        Me.dgvFTPServer.TabIndex = 0
        '
        'FTPServerListBindingSource
        '
        Me.FTPServerListBindingSource.DataSource = GetType(JobStart_BAL.FTPServerList)
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(804, 295)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Location = New System.Drawing.Point(671, 295)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(90, 23)
        Me.btnUpdate.TabIndex = 2
        Me.btnUpdate.Text = "Insert/Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnInsert
        '
        Me.btnInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInsert.Location = New System.Drawing.Point(580, 295)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(75, 23)
        Me.btnInsert.TabIndex = 3
        Me.btnInsert.Text = "Insert"
        Me.btnInsert.UseVisualStyleBackColor = True
        Me.btnInsert.Visible = False
        '
        'FTPServerListBindingSource1
        '
        Me.FTPServerListBindingSource1.DataSource = GetType(JobStart_BAL.FTPServerList)
        '
        'FTPServerIDDataGridViewTextBoxColumn
        '
        Me.FTPServerIDDataGridViewTextBoxColumn.DataPropertyName = "FTPServerID"
        Me.FTPServerIDDataGridViewTextBoxColumn.HeaderText = "FTP Server ID"
        Me.FTPServerIDDataGridViewTextBoxColumn.Name = "FTPServerIDDataGridViewTextBoxColumn"
        Me.FTPServerIDDataGridViewTextBoxColumn.Width = 70
        '
        'AppIdDataGridViewTextBoxColumn
        '
        Me.AppIdDataGridViewTextBoxColumn.DataPropertyName = "AppId"
        Me.AppIdDataGridViewTextBoxColumn.HeaderText = "App Id"
        Me.AppIdDataGridViewTextBoxColumn.Name = "AppIdDataGridViewTextBoxColumn"
        Me.AppIdDataGridViewTextBoxColumn.Width = 60
        '
        'ServerIdDataGridViewTextBoxColumn
        '
        Me.ServerIdDataGridViewTextBoxColumn.DataPropertyName = "ServerId"
        Me.ServerIdDataGridViewTextBoxColumn.HeaderText = "Server Id"
        Me.ServerIdDataGridViewTextBoxColumn.Name = "ServerIdDataGridViewTextBoxColumn"
        Me.ServerIdDataGridViewTextBoxColumn.Width = 60
        '
        'FTPHostCommonNameDataGridViewTextBoxColumn
        '
        Me.FTPHostCommonNameDataGridViewTextBoxColumn.DataPropertyName = "FTPHostCommonName"
        Me.FTPHostCommonNameDataGridViewTextBoxColumn.HeaderText = "Host common name"
        Me.FTPHostCommonNameDataGridViewTextBoxColumn.Name = "FTPHostCommonNameDataGridViewTextBoxColumn"
        '
        'FTPHostFullNameDataGridViewTextBoxColumn
        '
        Me.FTPHostFullNameDataGridViewTextBoxColumn.DataPropertyName = "FTPHostFullName"
        Me.FTPHostFullNameDataGridViewTextBoxColumn.HeaderText = "Host full name"
        Me.FTPHostFullNameDataGridViewTextBoxColumn.Name = "FTPHostFullNameDataGridViewTextBoxColumn"
        '
        'FTPHostSuffixDataGridViewTextBoxColumn
        '
        Me.FTPHostSuffixDataGridViewTextBoxColumn.DataPropertyName = "FTPHostSuffix"
        Me.FTPHostSuffixDataGridViewTextBoxColumn.HeaderText = "Host suffix"
        Me.FTPHostSuffixDataGridViewTextBoxColumn.Name = "FTPHostSuffixDataGridViewTextBoxColumn"
        '
        'FTPLocationSubDirectoryDataGridViewTextBoxColumn
        '
        Me.FTPLocationSubDirectoryDataGridViewTextBoxColumn.DataPropertyName = "FTPLocationSubDirectory"
        Me.FTPLocationSubDirectoryDataGridViewTextBoxColumn.HeaderText = "FTP Folder Location"
        Me.FTPLocationSubDirectoryDataGridViewTextBoxColumn.Name = "FTPLocationSubDirectoryDataGridViewTextBoxColumn"
        '
        'FTPUserNameDataGridViewTextBoxColumn
        '
        Me.FTPUserNameDataGridViewTextBoxColumn.DataPropertyName = "FTPUserName"
        Me.FTPUserNameDataGridViewTextBoxColumn.HeaderText = "FTP User Name"
        Me.FTPUserNameDataGridViewTextBoxColumn.Name = "FTPUserNameDataGridViewTextBoxColumn"
        '
        'FTPUserPasswordDataGridViewTextBoxColumn
        '
        Me.FTPUserPasswordDataGridViewTextBoxColumn.DataPropertyName = "FTPUserPassword"
        Me.FTPUserPasswordDataGridViewTextBoxColumn.HeaderText = "User password"
        Me.FTPUserPasswordDataGridViewTextBoxColumn.Name = "FTPUserPasswordDataGridViewTextBoxColumn"
        '
        'FTPSecurity1DataGridViewImageColumn
        '
        Me.FTPSecurity1DataGridViewImageColumn.DataPropertyName = "FTPSecurity_1"
        Me.FTPSecurity1DataGridViewImageColumn.HeaderText = "FTPSecurity_1"
        Me.FTPSecurity1DataGridViewImageColumn.Name = "FTPSecurity1DataGridViewImageColumn"
        Me.FTPSecurity1DataGridViewImageColumn.Visible = False
        '
        'FTPSecurity2DataGridViewImageColumn
        '
        Me.FTPSecurity2DataGridViewImageColumn.DataPropertyName = "FTPSecurity_2"
        Me.FTPSecurity2DataGridViewImageColumn.HeaderText = "FTPSecurity_2"
        Me.FTPSecurity2DataGridViewImageColumn.Name = "FTPSecurity2DataGridViewImageColumn"
        Me.FTPSecurity2DataGridViewImageColumn.Visible = False
        '
        'FTPSecurity3DataGridViewImageColumn
        '
        Me.FTPSecurity3DataGridViewImageColumn.DataPropertyName = "FTPSecurity_3"
        Me.FTPSecurity3DataGridViewImageColumn.HeaderText = "FTPSecurity_3"
        Me.FTPSecurity3DataGridViewImageColumn.Name = "FTPSecurity3DataGridViewImageColumn"
        Me.FTPSecurity3DataGridViewImageColumn.Visible = False
        '
        'FTPSecurity4DataGridViewTextBoxColumn
        '
        Me.FTPSecurity4DataGridViewTextBoxColumn.DataPropertyName = "FTPSecurity_4"
        Me.FTPSecurity4DataGridViewTextBoxColumn.HeaderText = "FTPSecurity_4"
        Me.FTPSecurity4DataGridViewTextBoxColumn.Name = "FTPSecurity4DataGridViewTextBoxColumn"
        Me.FTPSecurity4DataGridViewTextBoxColumn.Visible = False
        '
        'FTPServer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(892, 344)
        Me.Controls.Add(Me.btnInsert)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.dgvFTPServer)
        Me.Name = "FTPServer"
        Me.Text = "FTPServer"
        CType(Me.dgvFTPServer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FTPServerListBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FTPServerListBindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvFTPServer As System.Windows.Forms.DataGridView
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents FTPServerListBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents FTPServerListBindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents FTPServerIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AppIdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ServerIdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FTPHostCommonNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FTPHostFullNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FTPHostSuffixDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FTPLocationSubDirectoryDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FTPUserNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FTPUserPasswordDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FTPSecurity1DataGridViewImageColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents FTPSecurity2DataGridViewImageColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents FTPSecurity3DataGridViewImageColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents FTPSecurity4DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
