<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormErrorLogs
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
        Me.components = New System.ComponentModel.Container()
        Me.txtDataErrors = New System.Windows.Forms.TextBox()
        Me.txtExecErrors = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblExecErrorsEval = New System.Windows.Forms.Label()
        Me.lblDataErrEval = New System.Windows.Forms.Label()
        Me.lblDataErr = New System.Windows.Forms.Label()
        Me.lblExecErr = New System.Windows.Forms.Label()
        Me.btnDataErrEval = New System.Windows.Forms.Button()
        Me.btnExecErrEval = New System.Windows.Forms.Button()
        Me.ttLogs = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'txtDataErrors
        '
        Me.txtDataErrors.Location = New System.Drawing.Point(20, 37)
        Me.txtDataErrors.Name = "txtDataErrors"
        Me.txtDataErrors.Size = New System.Drawing.Size(339, 20)
        Me.txtDataErrors.TabIndex = 0
        Me.ttLogs.SetToolTip(Me.txtDataErrors, "Path to the file that contains data errors.")
        '
        'txtExecErrors
        '
        Me.txtExecErrors.Location = New System.Drawing.Point(20, 104)
        Me.txtExecErrors.Name = "txtExecErrors"
        Me.txtExecErrors.Size = New System.Drawing.Size(339, 20)
        Me.txtExecErrors.TabIndex = 1
        Me.ttLogs.SetToolTip(Me.txtExecErrors, "Path to the file that contains execution errors.")
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(348, 154)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblExecErrorsEval
        '
        Me.lblExecErrorsEval.AutoSize = True
        Me.lblExecErrorsEval.Location = New System.Drawing.Point(23, 127)
        Me.lblExecErrorsEval.Name = "lblExecErrorsEval"
        Me.lblExecErrorsEval.Size = New System.Drawing.Size(0, 13)
        Me.lblExecErrorsEval.TabIndex = 3
        '
        'lblDataErrEval
        '
        Me.lblDataErrEval.AutoSize = True
        Me.lblDataErrEval.Location = New System.Drawing.Point(23, 60)
        Me.lblDataErrEval.Name = "lblDataErrEval"
        Me.lblDataErrEval.Size = New System.Drawing.Size(0, 13)
        Me.lblDataErrEval.TabIndex = 4
        '
        'lblDataErr
        '
        Me.lblDataErr.AutoSize = True
        Me.lblDataErr.Location = New System.Drawing.Point(17, 21)
        Me.lblDataErr.Name = "lblDataErr"
        Me.lblDataErr.Size = New System.Drawing.Size(100, 13)
        Me.lblDataErr.TabIndex = 5
        Me.lblDataErr.Text = "Data Errors Log File"
        '
        'lblExecErr
        '
        Me.lblExecErr.AutoSize = True
        Me.lblExecErr.Location = New System.Drawing.Point(17, 88)
        Me.lblExecErr.Name = "lblExecErr"
        Me.lblExecErr.Size = New System.Drawing.Size(124, 13)
        Me.lblExecErr.TabIndex = 6
        Me.lblExecErr.Text = "Execution Errors Log File"
        '
        'btnDataErrEval
        '
        Me.btnDataErrEval.Location = New System.Drawing.Point(365, 35)
        Me.btnDataErrEval.Name = "btnDataErrEval"
        Me.btnDataErrEval.Size = New System.Drawing.Size(58, 22)
        Me.btnDataErrEval.TabIndex = 7
        Me.btnDataErrEval.Text = "Evaluate"
        Me.btnDataErrEval.UseVisualStyleBackColor = True
        '
        'btnExecErrEval
        '
        Me.btnExecErrEval.Location = New System.Drawing.Point(365, 104)
        Me.btnExecErrEval.Name = "btnExecErrEval"
        Me.btnExecErrEval.Size = New System.Drawing.Size(58, 22)
        Me.btnExecErrEval.TabIndex = 8
        Me.btnExecErrEval.Text = "Evaluate"
        Me.btnExecErrEval.UseVisualStyleBackColor = True
        '
        'FormErrorLogs
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 191)
        Me.Controls.Add(Me.btnExecErrEval)
        Me.Controls.Add(Me.btnDataErrEval)
        Me.Controls.Add(Me.lblExecErr)
        Me.Controls.Add(Me.lblDataErr)
        Me.Controls.Add(Me.lblDataErrEval)
        Me.Controls.Add(Me.lblExecErrorsEval)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtExecErrors)
        Me.Controls.Add(Me.txtDataErrors)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FormErrorLogs"
        Me.Text = "Log Files"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDataErrors As System.Windows.Forms.TextBox
    Friend WithEvents txtExecErrors As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblExecErrorsEval As System.Windows.Forms.Label
    Friend WithEvents lblDataErrEval As System.Windows.Forms.Label
    Friend WithEvents lblDataErr As System.Windows.Forms.Label
    Friend WithEvents lblExecErr As System.Windows.Forms.Label
    Friend WithEvents btnDataErrEval As System.Windows.Forms.Button
    Friend WithEvents btnExecErrEval As System.Windows.Forms.Button
    Friend WithEvents ttLogs As System.Windows.Forms.ToolTip
End Class
