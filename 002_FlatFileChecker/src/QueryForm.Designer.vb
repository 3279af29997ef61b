Partial Class QueryForm
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'frmGeneralQuery
        '
        Me.ClientSize = New System.Drawing.Size(152, 34)
        Me.Name = "frmGeneralQuery"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMyBorders As System.Windows.Forms.Panel
    Friend WithEvents rbMyNotExists As System.Windows.Forms.RadioButton
    Friend WithEvents rbMyRowCount As System.Windows.Forms.RadioButton
    Friend WithEvents rbMyExists As System.Windows.Forms.RadioButton
    Friend WithEvents txtMyCardinality As System.Windows.Forms.TextBox
    Friend WithEvents cmbMyOperator As System.Windows.Forms.ComboBox
End Class
