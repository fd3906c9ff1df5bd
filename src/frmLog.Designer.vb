Namespace Conversions

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class frmLog
        Inherits System.Windows.Forms.Form

        Friend WithEvents dgvLog As System.Windows.Forms.DataGridView
        Friend WithEvents btnClose As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.dgvLog = New System.Windows.Forms.DataGridView()
            Me.btnClose = New System.Windows.Forms.Button()
            CType(Me.dgvLog, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'dgvLog
            '
            Me.dgvLog.AllowUserToAddRows = False
            Me.dgvLog.AllowUserToDeleteRows = False
            Me.dgvLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.dgvLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
            Me.dgvLog.Location = New System.Drawing.Point(12, 12)
            Me.dgvLog.Name = "dgvLog"
            Me.dgvLog.ReadOnly = True
            Me.dgvLog.Size = New System.Drawing.Size(860, 497)
            Me.dgvLog.TabIndex = 0
            '
            'btnClose
            '
            Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnClose.Location = New System.Drawing.Point(797, 519)
            Me.btnClose.Name = "btnClose"
            Me.btnClose.Size = New System.Drawing.Size(75, 23)
            Me.btnClose.TabIndex = 1
            Me.btnClose.Text = "Close"
            Me.btnClose.UseVisualStyleBackColor = True
            '
            'frmLog
            '
            Me.AcceptButton = Me.btnClose
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.CancelButton = Me.btnClose
            Me.ClientSize = New System.Drawing.Size(884, 554)
            Me.Controls.Add(Me.btnClose)
            Me.Controls.Add(Me.dgvLog)
            Me.MinimizeBox = False
            Me.Name = "frmLog"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Conversion Log"
            CType(Me.dgvLog, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
