<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBUserAccountDisplay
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.btnInsert = New System.Windows.Forms.Button
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.dgvDBUserAccountDisplay = New System.Windows.Forms.DataGridView
        Me.DBUserAccountDisplayListBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DBUserAccountIDDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.JobIdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.JobNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ServerIdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ServerNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DatabaseIdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DatabaseNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DBAccountNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Security1DataGridViewImageColumn = New System.Windows.Forms.DataGridViewImageColumn
        Me.Security2DataGridViewImageColumn = New System.Windows.Forms.DataGridViewImageColumn
        Me.Security3DataGridViewImageColumn = New System.Windows.Forms.DataGridViewImageColumn
        Me.Security4DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DBAccountPassword = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgvDBUserAccountDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DBUserAccountDisplayListBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnInsert, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnUpdate, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(539, 274)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(197, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnInsert
        '
        Me.btnInsert.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnInsert.Location = New System.Drawing.Point(6, 3)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(85, 23)
        Me.btnInsert.TabIndex = 0
        Me.btnInsert.Text = "Insert"
        Me.btnInsert.Visible = False
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(101, 3)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(85, 23)
        Me.btnUpdate.TabIndex = 2
        Me.btnUpdate.Text = "Insert/Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(763, 277)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'dgvDBUserAccountDisplay
        '
        Me.dgvDBUserAccountDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvDBUserAccountDisplay.AutoGenerateColumns = False
        Me.dgvDBUserAccountDisplay.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvDBUserAccountDisplay.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDBUserAccountDisplay.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DBUserAccountIDDataGridViewTextBoxColumn, Me.JobIdDataGridViewTextBoxColumn, Me.JobNameDataGridViewTextBoxColumn, Me.ServerIdDataGridViewTextBoxColumn, Me.ServerNameDataGridViewTextBoxColumn, Me.DatabaseIdDataGridViewTextBoxColumn, Me.DatabaseNameDataGridViewTextBoxColumn, Me.DBAccountNameDataGridViewTextBoxColumn, Me.Security1DataGridViewImageColumn, Me.Security2DataGridViewImageColumn, Me.Security3DataGridViewImageColumn, Me.Security4DataGridViewTextBoxColumn, Me.DBAccountPassword})
        Me.dgvDBUserAccountDisplay.DataBindings.Add(New System.Windows.Forms.Binding("DataSource", Me.DBUserAccountDisplayListBindingSource, "JobId", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, "N2"))
        Me.dgvDBUserAccountDisplay.DataSource = Me.DBUserAccountDisplayListBindingSource
        Me.dgvDBUserAccountDisplay.Location = New System.Drawing.Point(12, 12)
        Me.dgvDBUserAccountDisplay.Name = "dgvDBUserAccountDisplay"
        Me.dgvDBUserAccountDisplay.Size = New System.Drawing.Size(818, 238)
        Me.dgvDBUserAccountDisplay.TabIndex = 1
        '
        'DBUserAccountDisplayListBindingSource
        '
        Me.DBUserAccountDisplayListBindingSource.DataSource = GetType(JobStart_BAL.DBUserAccountDisplayList)
        '
        'DBUserAccountIDDataGridViewTextBoxColumn
        '
        Me.DBUserAccountIDDataGridViewTextBoxColumn.DataPropertyName = "DBUserAccountID"
        Me.DBUserAccountIDDataGridViewTextBoxColumn.HeaderText = "DB user account ID"
        Me.DBUserAccountIDDataGridViewTextBoxColumn.Name = "DBUserAccountIDDataGridViewTextBoxColumn"
        Me.DBUserAccountIDDataGridViewTextBoxColumn.Width = 90
        '
        'JobIdDataGridViewTextBoxColumn
        '
        Me.JobIdDataGridViewTextBoxColumn.DataPropertyName = "JobId"
        Me.JobIdDataGridViewTextBoxColumn.HeaderText = "Job Id"
        Me.JobIdDataGridViewTextBoxColumn.Name = "JobIdDataGridViewTextBoxColumn"
        Me.JobIdDataGridViewTextBoxColumn.Width = 50
        '
        'JobNameDataGridViewTextBoxColumn
        '
        Me.JobNameDataGridViewTextBoxColumn.DataPropertyName = "JobName"
        Me.JobNameDataGridViewTextBoxColumn.HeaderText = "Job name"
        Me.JobNameDataGridViewTextBoxColumn.Name = "JobNameDataGridViewTextBoxColumn"
        Me.JobNameDataGridViewTextBoxColumn.Width = 110
        '
        'ServerIdDataGridViewTextBoxColumn
        '
        Me.ServerIdDataGridViewTextBoxColumn.DataPropertyName = "ServerId"
        Me.ServerIdDataGridViewTextBoxColumn.HeaderText = "Server Id"
        Me.ServerIdDataGridViewTextBoxColumn.Name = "ServerIdDataGridViewTextBoxColumn"
        Me.ServerIdDataGridViewTextBoxColumn.Width = 50
        '
        'ServerNameDataGridViewTextBoxColumn
        '
        Me.ServerNameDataGridViewTextBoxColumn.DataPropertyName = "ServerName"
        Me.ServerNameDataGridViewTextBoxColumn.HeaderText = "Server name"
        Me.ServerNameDataGridViewTextBoxColumn.Name = "ServerNameDataGridViewTextBoxColumn"
        '
        'DatabaseIdDataGridViewTextBoxColumn
        '
        Me.DatabaseIdDataGridViewTextBoxColumn.DataPropertyName = "DatabaseId"
        Me.DatabaseIdDataGridViewTextBoxColumn.HeaderText = "Database Id"
        Me.DatabaseIdDataGridViewTextBoxColumn.Name = "DatabaseIdDataGridViewTextBoxColumn"
        Me.DatabaseIdDataGridViewTextBoxColumn.Width = 60
        '
        'DatabaseNameDataGridViewTextBoxColumn
        '
        Me.DatabaseNameDataGridViewTextBoxColumn.DataPropertyName = "DatabaseName"
        Me.DatabaseNameDataGridViewTextBoxColumn.HeaderText = "Database name"
        Me.DatabaseNameDataGridViewTextBoxColumn.Name = "DatabaseNameDataGridViewTextBoxColumn"
        '
        'DBAccountNameDataGridViewTextBoxColumn
        '
        Me.DBAccountNameDataGridViewTextBoxColumn.DataPropertyName = "DBAccountName"
        Me.DBAccountNameDataGridViewTextBoxColumn.HeaderText = "Account name"
        Me.DBAccountNameDataGridViewTextBoxColumn.Name = "DBAccountNameDataGridViewTextBoxColumn"
        '
        'Security1DataGridViewImageColumn
        '
        Me.Security1DataGridViewImageColumn.DataPropertyName = "Security_1"
        Me.Security1DataGridViewImageColumn.HeaderText = "Security_1"
        Me.Security1DataGridViewImageColumn.Name = "Security1DataGridViewImageColumn"
        Me.Security1DataGridViewImageColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Security1DataGridViewImageColumn.Visible = False
        '
        'Security2DataGridViewImageColumn
        '
        Me.Security2DataGridViewImageColumn.DataPropertyName = "Security_2"
        Me.Security2DataGridViewImageColumn.HeaderText = "Security_2"
        Me.Security2DataGridViewImageColumn.Name = "Security2DataGridViewImageColumn"
        Me.Security2DataGridViewImageColumn.Visible = False
        '
        'Security3DataGridViewImageColumn
        '
        Me.Security3DataGridViewImageColumn.DataPropertyName = "Security_3"
        Me.Security3DataGridViewImageColumn.HeaderText = "Security_3"
        Me.Security3DataGridViewImageColumn.Name = "Security3DataGridViewImageColumn"
        Me.Security3DataGridViewImageColumn.Visible = False
        '
        'Security4DataGridViewTextBoxColumn
        '
        Me.Security4DataGridViewTextBoxColumn.DataPropertyName = "Security_4"
        Me.Security4DataGridViewTextBoxColumn.HeaderText = "Security_4"
        Me.Security4DataGridViewTextBoxColumn.Name = "Security4DataGridViewTextBoxColumn"
        Me.Security4DataGridViewTextBoxColumn.Visible = False
        '
        'DBAccountPassword
        '
        Me.DBAccountPassword.DataPropertyName = "DBAccountPassword"
        Me.DBAccountPassword.HeaderText = "Account password"
        Me.DBAccountPassword.Name = "DBAccountPassword"
        '
        'DBUserAccountDisplay
        '
        Me.AcceptButton = Me.btnInsert
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(842, 315)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.dgvDBUserAccountDisplay)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DBUserAccountDisplay"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DBUserAccountDisplay"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dgvDBUserAccountDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DBUserAccountDisplayListBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents dgvDBUserAccountDisplay As System.Windows.Forms.DataGridView
    Friend WithEvents DBUserAccountDisplayListBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents DBUserAccountIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents JobIdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents JobNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ServerIdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ServerNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DatabaseIdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DatabaseNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DBAccountNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Security1DataGridViewImageColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Security2DataGridViewImageColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Security3DataGridViewImageColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Security4DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DBAccountPassword As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
