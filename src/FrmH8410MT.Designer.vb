<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmH8410MT
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHINBAN = New System.Windows.Forms.Label()
        Me.dgvTenpo = New System.Windows.Forms.DataGridView()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.dgvTenpo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblHINBAN
        '
        Me.lblHINBAN.AutoSize = True
        Me.lblHINBAN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHINBAN.Location = New System.Drawing.Point(12, 12)
        Me.lblHINBAN.Name = "lblHINBAN"
        '
        'dgvTenpo
        '
        Me.dgvTenpo.AllowUserToAddRows = False
        Me.dgvTenpo.AllowUserToDeleteRows = False
        Me.dgvTenpo.ReadOnly = True
        Me.dgvTenpo.RowHeadersVisible = False
        Me.dgvTenpo.Location = New System.Drawing.Point(12, 40)
        Me.dgvTenpo.Name = "dgvTenpo"
        Me.dgvTenpo.Size = New System.Drawing.Size(460, 260)
        Me.dgvTenpo.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(372, 310)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 28)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "閉じる"
        '
        'FrmH8410MT
        '
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(484, 350)
        Me.Controls.Add(Me.lblHINBAN)
        Me.Controls.Add(Me.dgvTenpo)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmH8410MT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "商品詳細"
        CType(Me.dgvTenpo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHINBAN As System.Windows.Forms.Label
    Friend WithEvents dgvTenpo As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
