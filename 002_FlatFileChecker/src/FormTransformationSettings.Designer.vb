<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTransformationSettings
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbtOffline = New System.Windows.Forms.RadioButton()
        Me.rbtOnline = New System.Windows.Forms.RadioButton()
        Me.rbtCustom = New System.Windows.Forms.RadioButton()
        Me.txtCustomURI = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rbtOffline
        '
        Me.rbtOffline.AutoSize = True
        Me.rbtOffline.Location = New System.Drawing.Point(12, 12)
        Me.rbtOffline.Name = "rbtOffline"
        Me.rbtOffline.TabIndex = 0
        Me.rbtOffline.Text = "Style sheet installed with the program"
        '
        'rbtOnline
        '
        Me.rbtOnline.AutoSize = True
        Me.rbtOnline.Location = New System.Drawing.Point(12, 38)
        Me.rbtOnline.Name = "rbtOnline"
        Me.rbtOnline.TabIndex = 1
        Me.rbtOnline.Text = "Online style sheet"
        '
        'rbtCustom
        '
        Me.rbtCustom.AutoSize = True
        Me.rbtCustom.Location = New System.Drawing.Point(12, 64)
        Me.rbtCustom.Name = "rbtCustom"
        Me.rbtCustom.TabIndex = 2
        Me.rbtCustom.Text = "Custom style sheet:"
        '
        'txtCustomURI
        '
        Me.txtCustomURI.Location = New System.Drawing.Point(30, 90)
        Me.txtCustomURI.Name = "txtCustomURI"
        Me.txtCustomURI.Size = New System.Drawing.Size(342, 20)
        Me.txtCustomURI.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(216, 124)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 26)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(297, 124)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 26)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FormTransformationSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(384, 162)
        Me.Controls.Add(Me.rbtOffline)
        Me.Controls.Add(Me.rbtOnline)
        Me.Controls.Add(Me.rbtCustom)
        Me.Controls.Add(Me.txtCustomURI)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormTransformationSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Transformation Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbtOffline As System.Windows.Forms.RadioButton
    Friend WithEvents rbtOnline As System.Windows.Forms.RadioButton
    Friend WithEvents rbtCustom As System.Windows.Forms.RadioButton
    Friend WithEvents txtCustomURI As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
