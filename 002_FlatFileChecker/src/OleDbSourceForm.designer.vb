<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OleDbSourceForm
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
        Me.cmbConnection = New System.Windows.Forms.ComboBox
        Me.AddConnection = New FlatFileChecker.RoundButton
        Me.lblConnection = New System.Windows.Forms.Label
        Me.txtTable = New System.Windows.Forms.TextBox
        Me.txtAlias = New System.Windows.Forms.TextBox
        Me.lblAlias = New System.Windows.Forms.Label
        Me.lblTable = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.dsDataSaver = New FlatFileChecker.DataSaverControl
        Me.SuspendLayout()
        '
        'cmbConnection
        '
        Me.cmbConnection.FormattingEnabled = True
        Me.cmbConnection.Location = New System.Drawing.Point(84, 40)
        Me.cmbConnection.Name = "cmbConnection"
        Me.cmbConnection.Size = New System.Drawing.Size(135, 21)
        Me.cmbConnection.TabIndex = 0
        '
        'AddConnection
        '
        Me.AddConnection.Location = New System.Drawing.Point(225, 36)
        Me.AddConnection.Name = "AddConnection"
        Me.AddConnection.Size = New System.Drawing.Size(25, 25)
        Me.AddConnection.TabIndex = 1
        '
        'lblConnection
        '
        Me.lblConnection.AutoSize = True
        Me.lblConnection.Location = New System.Drawing.Point(14, 43)
        Me.lblConnection.Name = "lblConnection"
        Me.lblConnection.Size = New System.Drawing.Size(64, 13)
        Me.lblConnection.TabIndex = 2
        Me.lblConnection.Text = "Connection:"
        '
        'txtTable
        '
        Me.txtTable.Location = New System.Drawing.Point(83, 73)
        Me.txtTable.Name = "txtTable"
        Me.txtTable.Size = New System.Drawing.Size(166, 20)
        Me.txtTable.TabIndex = 3
        '
        'txtAlias
        '
        Me.txtAlias.Location = New System.Drawing.Point(84, 6)
        Me.txtAlias.Name = "txtAlias"
        Me.txtAlias.Size = New System.Drawing.Size(166, 20)
        Me.txtAlias.TabIndex = 4
        '
        'lblAlias
        '
        Me.lblAlias.AutoSize = True
        Me.lblAlias.Location = New System.Drawing.Point(14, 9)
        Me.lblAlias.Name = "lblAlias"
        Me.lblAlias.Size = New System.Drawing.Size(63, 13)
        Me.lblAlias.TabIndex = 5
        Me.lblAlias.Text = "Alias Name:"
        '
        'lblTable
        '
        Me.lblTable.AutoSize = True
        Me.lblTable.Location = New System.Drawing.Point(13, 76)
        Me.lblTable.Name = "lblTable"
        Me.lblTable.Size = New System.Drawing.Size(68, 13)
        Me.lblTable.TabIndex = 6
        Me.lblTable.Text = "Table Name:"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(264, 229)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(183, 229)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 8
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'dsDataSaver
        '
        Me.dsDataSaver.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dsDataSaver.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dsDataSaver.Location = New System.Drawing.Point(12, 124)
        Me.dsDataSaver.Name = "dsDataSaver"
        Me.dsDataSaver.Size = New System.Drawing.Size(324, 84)
        Me.dsDataSaver.TabIndex = 9
        '
        'OleDbSourceForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(351, 264)
        Me.Controls.Add(Me.dsDataSaver)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblTable)
        Me.Controls.Add(Me.lblAlias)
        Me.Controls.Add(Me.txtAlias)
        Me.Controls.Add(Me.txtTable)
        Me.Controls.Add(Me.lblConnection)
        Me.Controls.Add(Me.AddConnection)
        Me.Controls.Add(Me.cmbConnection)
        Me.MinimumSize = New System.Drawing.Size(360, 300)
        Me.Name = "OleDbSourceForm"
        Me.Text = "Database Source"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbConnection As System.Windows.Forms.ComboBox
    Friend WithEvents AddConnection As FlatFileChecker.RoundButton
    Friend WithEvents lblConnection As System.Windows.Forms.Label
    Friend WithEvents txtTable As System.Windows.Forms.TextBox
    Friend WithEvents txtAlias As System.Windows.Forms.TextBox
    Friend WithEvents lblAlias As System.Windows.Forms.Label
    Friend WithEvents lblTable As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents dsDataSaver As FlatFileChecker.DataSaverControl
End Class
