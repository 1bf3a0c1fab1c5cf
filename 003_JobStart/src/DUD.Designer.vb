<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DUD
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
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.dgvDUD = New System.Windows.Forms.DataGridView
        Me.DUDBindingSource3 = New System.Windows.Forms.BindingSource(Me.components)
        Me.DUDBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DUDBindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.DUDBindingSource2 = New System.Windows.Forms.BindingSource(Me.components)
        Me.DBUserAccountDisplayID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.JobID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.JobName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgvDUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DUDBindingSource3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DUDBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DUDBindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DUDBindingSource2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(524, 274)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'dgvDUD
        '
        Me.dgvDUD.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDUD.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DBUserAccountDisplayID, Me.JobID, Me.JobName})
        Me.dgvDUD.Location = New System.Drawing.Point(1, 1)
        Me.dgvDUD.Name = "dgvDUD"
        Me.dgvDUD.Size = New System.Drawing.Size(240, 150)
        Me.dgvDUD.TabIndex = 1
        '
        'DUDBindingSource3
        '
        Me.DUDBindingSource3.DataSource = GetType(DUD)
        '
        'DUDBindingSource
        '
        Me.DUDBindingSource.DataSource = GetType(DUD)
        '
        'DUDBindingSource1
        '
        Me.DUDBindingSource1.DataSource = GetType(DUD)
        '
        'DUDBindingSource2
        '
        Me.DUDBindingSource2.DataSource = GetType(DUD)
        '
        'DBUserAccountDisplayID
        '
        Me.DBUserAccountDisplayID.HeaderText = "DB user account ID"
        Me.DBUserAccountDisplayID.Name = "DBUserAccountDisplayID"
        '
        'JobID
        '
        Me.JobID.HeaderText = "Job ID"
        Me.JobID.Name = "JobID"
        '
        'JobName
        '
        Me.JobName.HeaderText = "Job name"
        Me.JobName.Name = DUD.k_fld_DUDJobName
        '
        'DUD
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(682, 315)
        Me.Controls.Add(Me.dgvDUD)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DUD"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DUD"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dgvDUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DUDBindingSource3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DUDBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DUDBindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DUDBindingSource2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents dgvDUD As System.Windows.Forms.DataGridView
    Friend WithEvents DUDBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents DUDBindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents DUDBindingSource3 As System.Windows.Forms.BindingSource
    Friend WithEvents DUDBindingSource2 As System.Windows.Forms.BindingSource
    Friend WithEvents DBUserAccountDisplayID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents JobID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents JobName As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
