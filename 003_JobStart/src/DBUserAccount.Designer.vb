<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBUserAccount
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnInsert = New System.Windows.Forms.Button
        Me.lblDBUserAccount = New System.Windows.Forms.Label
        Me.cboDBUserAccount = New System.Windows.Forms.ComboBox
        Me.lblJob = New System.Windows.Forms.Label
        Me.lblServer = New System.Windows.Forms.Label
        Me.lblDatabase = New System.Windows.Forms.Label
        Me.cboJob = New System.Windows.Forms.ComboBox
        Me.cboServer = New System.Windows.Forms.ComboBox
        Me.cboDatabase = New System.Windows.Forms.ComboBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtDBAccountPassword = New System.Windows.Forms.TextBox
        Me.txtDBAccountName = New System.Windows.Forms.TextBox
        Me.lblDBAccountPassword = New System.Windows.Forms.Label
        Me.lblDBAccountName = New System.Windows.Forms.Label
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.dgvDBUserAccount = New System.Windows.Forms.DataGridView
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.dgvDBUserAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(607, 274)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(76, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'btnInsert
        '
        Me.btnInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnInsert.Location = New System.Drawing.Point(106, 277)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(67, 23)
        Me.btnInsert.TabIndex = 0
        Me.btnInsert.Text = "Insert"
        '
        'lblDBUserAccount
        '
        Me.lblDBUserAccount.AutoSize = True
        Me.lblDBUserAccount.Location = New System.Drawing.Point(55, 26)
        Me.lblDBUserAccount.Name = "lblDBUserAccount"
        Me.lblDBUserAccount.Size = New System.Drawing.Size(118, 13)
        Me.lblDBUserAccount.TabIndex = 1
        Me.lblDBUserAccount.Text = "Database user account"
        '
        'cboDBUserAccount
        '
        Me.cboDBUserAccount.FormattingEnabled = True
        Me.cboDBUserAccount.Location = New System.Drawing.Point(188, 23)
        Me.cboDBUserAccount.Name = "cboDBUserAccount"
        Me.cboDBUserAccount.Size = New System.Drawing.Size(144, 21)
        Me.cboDBUserAccount.TabIndex = 2
        '
        'lblJob
        '
        Me.lblJob.AutoSize = True
        Me.lblJob.Location = New System.Drawing.Point(149, 58)
        Me.lblJob.Name = "lblJob"
        Me.lblJob.Size = New System.Drawing.Size(24, 13)
        Me.lblJob.TabIndex = 3
        Me.lblJob.Text = "Job"
        Me.lblJob.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(135, 90)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(38, 13)
        Me.lblServer.TabIndex = 4
        Me.lblServer.Text = "Server"
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(120, 122)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(53, 13)
        Me.lblDatabase.TabIndex = 5
        Me.lblDatabase.Text = "Database"
        Me.lblDatabase.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboJob
        '
        Me.cboJob.FormattingEnabled = True
        Me.cboJob.Location = New System.Drawing.Point(188, 55)
        Me.cboJob.Name = "cboJob"
        Me.cboJob.Size = New System.Drawing.Size(144, 21)
        Me.cboJob.TabIndex = 6
        '
        'cboServer
        '
        Me.cboServer.FormattingEnabled = True
        Me.cboServer.Location = New System.Drawing.Point(188, 87)
        Me.cboServer.Name = "cboServer"
        Me.cboServer.Size = New System.Drawing.Size(144, 21)
        Me.cboServer.TabIndex = 7
        '
        'cboDatabase
        '
        Me.cboDatabase.FormattingEnabled = True
        Me.cboDatabase.Location = New System.Drawing.Point(188, 119)
        Me.cboDatabase.Name = "cboDatabase"
        Me.cboDatabase.Size = New System.Drawing.Size(144, 21)
        Me.cboDatabase.TabIndex = 8
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtDBAccountPassword)
        Me.Panel1.Controls.Add(Me.txtDBAccountName)
        Me.Panel1.Controls.Add(Me.lblDBAccountPassword)
        Me.Panel1.Controls.Add(Me.lblDBAccountName)
        Me.Panel1.Location = New System.Drawing.Point(12, 159)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(408, 98)
        Me.Panel1.TabIndex = 9
        '
        'txtDBAccountPassword
        '
        Me.txtDBAccountPassword.Location = New System.Drawing.Point(176, 48)
        Me.txtDBAccountPassword.Name = "txtDBAccountPassword"
        Me.txtDBAccountPassword.Size = New System.Drawing.Size(185, 20)
        Me.txtDBAccountPassword.TabIndex = 3
        '
        'txtDBAccountName
        '
        Me.txtDBAccountName.Location = New System.Drawing.Point(176, 15)
        Me.txtDBAccountName.Name = "txtDBAccountName"
        Me.txtDBAccountName.Size = New System.Drawing.Size(185, 20)
        Me.txtDBAccountName.TabIndex = 2
        '
        'lblDBAccountPassword
        '
        Me.lblDBAccountPassword.AutoSize = True
        Me.lblDBAccountPassword.Location = New System.Drawing.Point(18, 51)
        Me.lblDBAccountPassword.Name = "lblDBAccountPassword"
        Me.lblDBAccountPassword.Size = New System.Drawing.Size(143, 13)
        Me.lblDBAccountPassword.TabIndex = 1
        Me.lblDBAccountPassword.Text = "Database account password"
        '
        'lblDBAccountName
        '
        Me.lblDBAccountName.AutoSize = True
        Me.lblDBAccountName.Location = New System.Drawing.Point(37, 18)
        Me.lblDBAccountName.Name = "lblDBAccountName"
        Me.lblDBAccountName.Size = New System.Drawing.Size(124, 13)
        Me.lblDBAccountName.TabIndex = 0
        Me.lblDBAccountName.Text = "Database account name"
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Location = New System.Drawing.Point(196, 277)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdate.TabIndex = 10
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'dgvDBUserAccount
        '
        Me.dgvDBUserAccount.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDBUserAccount.Location = New System.Drawing.Point(487, 60)
        Me.dgvDBUserAccount.Name = "dgvDBUserAccount"
        Me.dgvDBUserAccount.Size = New System.Drawing.Size(240, 150)
        Me.dgvDBUserAccount.TabIndex = 11
        '
        'DBUserAccount
        '
        Me.AcceptButton = Me.btnInsert
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(765, 315)
        Me.Controls.Add(Me.dgvDBUserAccount)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnInsert)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cboDatabase)
        Me.Controls.Add(Me.cboServer)
        Me.Controls.Add(Me.cboJob)
        Me.Controls.Add(Me.lblDatabase)
        Me.Controls.Add(Me.lblServer)
        Me.Controls.Add(Me.lblJob)
        Me.Controls.Add(Me.cboDBUserAccount)
        Me.Controls.Add(Me.lblDBUserAccount)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DBUserAccount"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DBUserAccount"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.dgvDBUserAccount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblDBUserAccount As System.Windows.Forms.Label
    Friend WithEvents cboDBUserAccount As System.Windows.Forms.ComboBox
    Friend WithEvents lblJob As System.Windows.Forms.Label
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents cboJob As System.Windows.Forms.ComboBox
    Friend WithEvents cboServer As System.Windows.Forms.ComboBox
    Friend WithEvents cboDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtDBAccountPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtDBAccountName As System.Windows.Forms.TextBox
    Friend WithEvents lblDBAccountPassword As System.Windows.Forms.Label
    Friend WithEvents lblDBAccountName As System.Windows.Forms.Label
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents dgvDBUserAccount As System.Windows.Forms.DataGridView
End Class
