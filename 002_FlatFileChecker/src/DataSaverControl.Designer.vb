<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataSaverControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.btnEditMapping = New System.Windows.Forms.Button
        Me.rbDatabase = New System.Windows.Forms.RadioButton
        Me.cmbDbRecordSavers = New System.Windows.Forms.ComboBox
        Me.lblValidRecordsDestination = New System.Windows.Forms.Label
        Me.rbSaveToFile = New System.Windows.Forms.RadioButton
        Me.txtSaveTo = New System.Windows.Forms.TextBox
        Me.lblEvaluatedSaveToPath = New System.Windows.Forms.Label
        Me.btnEvalSaveTo = New System.Windows.Forms.Button
        Me.chkSaveValid = New System.Windows.Forms.CheckBox
        Me.btnNewRecordSaver = New FlatFileChecker.RoundButton
        Me.SuspendLayout()
        '
        'btnEditMapping
        '
        Me.btnEditMapping.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditMapping.Location = New System.Drawing.Point(408, 40)
        Me.btnEditMapping.Name = "btnEditMapping"
        Me.btnEditMapping.Size = New System.Drawing.Size(75, 25)
        Me.btnEditMapping.TabIndex = 13
        Me.btnEditMapping.Text = "Edit"
        Me.btnEditMapping.UseVisualStyleBackColor = True
        '
        'rbDatabase
        '
        Me.rbDatabase.AutoSize = True
        Me.rbDatabase.Location = New System.Drawing.Point(132, 20)
        Me.rbDatabase.Name = "rbDatabase"
        Me.rbDatabase.Size = New System.Drawing.Size(71, 17)
        Me.rbDatabase.TabIndex = 9
        Me.rbDatabase.Text = "Database"
        Me.rbDatabase.UseVisualStyleBackColor = True
        '
        'cmbDbRecordSavers
        '
        Me.cmbDbRecordSavers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDbRecordSavers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDbRecordSavers.FormattingEnabled = True
        Me.cmbDbRecordSavers.Location = New System.Drawing.Point(61, 45)
        Me.cmbDbRecordSavers.Name = "cmbDbRecordSavers"
        Me.cmbDbRecordSavers.Size = New System.Drawing.Size(314, 21)
        Me.cmbDbRecordSavers.TabIndex = 12
        '
        'lblValidRecordsDestination
        '
        Me.lblValidRecordsDestination.AutoSize = True
        Me.lblValidRecordsDestination.Location = New System.Drawing.Point(9, 46)
        Me.lblValidRecordsDestination.Name = "lblValidRecordsDestination"
        Me.lblValidRecordsDestination.Size = New System.Drawing.Size(51, 13)
        Me.lblValidRecordsDestination.TabIndex = 10
        Me.lblValidRecordsDestination.Text = "File Path:"
        '
        'rbSaveToFile
        '
        Me.rbSaveToFile.AutoSize = True
        Me.rbSaveToFile.Checked = True
        Me.rbSaveToFile.Location = New System.Drawing.Point(61, 21)
        Me.rbSaveToFile.Name = "rbSaveToFile"
        Me.rbSaveToFile.Size = New System.Drawing.Size(65, 17)
        Me.rbSaveToFile.TabIndex = 8
        Me.rbSaveToFile.TabStop = True
        Me.rbSaveToFile.Text = "Text File"
        Me.rbSaveToFile.UseVisualStyleBackColor = True
        '
        'txtSaveTo
        '
        Me.txtSaveTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSaveTo.Location = New System.Drawing.Point(61, 43)
        Me.txtSaveTo.Name = "txtSaveTo"
        Me.txtSaveTo.Size = New System.Drawing.Size(352, 20)
        Me.txtSaveTo.TabIndex = 6
        '
        'lblEvaluatedSaveToPath
        '
        Me.lblEvaluatedSaveToPath.AutoSize = True
        Me.lblEvaluatedSaveToPath.Location = New System.Drawing.Point(69, 66)
        Me.lblEvaluatedSaveToPath.Name = "lblEvaluatedSaveToPath"
        Me.lblEvaluatedSaveToPath.Size = New System.Drawing.Size(0, 13)
        Me.lblEvaluatedSaveToPath.TabIndex = 108
        '
        'btnEvalSaveTo
        '
        Me.btnEvalSaveTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEvalSaveTo.Location = New System.Drawing.Point(408, 40)
        Me.btnEvalSaveTo.Name = "btnEvalSaveTo"
        Me.btnEvalSaveTo.Size = New System.Drawing.Size(75, 25)
        Me.btnEvalSaveTo.TabIndex = 109
        Me.btnEvalSaveTo.Text = "Evaluate"
        Me.btnEvalSaveTo.UseVisualStyleBackColor = True
        '
        'chkSaveValid
        '
        Me.chkSaveValid.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSaveValid.AutoSize = True
        Me.chkSaveValid.Location = New System.Drawing.Point(3, 1)
        Me.chkSaveValid.Name = "chkSaveValid"
        Me.chkSaveValid.Size = New System.Drawing.Size(129, 17)
        Me.chkSaveValid.TabIndex = 110
        Me.chkSaveValid.Text = "Save valid records to:"
        Me.chkSaveValid.UseVisualStyleBackColor = True
        '
        'btnNewRecordSaver
        '
        Me.btnNewRecordSaver.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNewRecordSaver.Location = New System.Drawing.Point(381, 44)
        Me.btnNewRecordSaver.Name = "btnNewRecordSaver"
        Me.btnNewRecordSaver.Size = New System.Drawing.Size(21, 21)
        Me.btnNewRecordSaver.TabIndex = 0
        '
        'DataSaverControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.chkSaveValid)
        Me.Controls.Add(Me.btnEvalSaveTo)
        Me.Controls.Add(Me.lblEvaluatedSaveToPath)
        Me.Controls.Add(Me.btnEditMapping)
        Me.Controls.Add(Me.lblValidRecordsDestination)
        Me.Controls.Add(Me.txtSaveTo)
        Me.Controls.Add(Me.rbDatabase)
        Me.Controls.Add(Me.rbSaveToFile)
        Me.Controls.Add(Me.btnNewRecordSaver)
        Me.Controls.Add(Me.cmbDbRecordSavers)
        Me.Name = "DataSaverControl"
        Me.Size = New System.Drawing.Size(492, 82)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnEditMapping As System.Windows.Forms.Button
    Friend WithEvents rbDatabase As System.Windows.Forms.RadioButton
    Friend WithEvents cmbDbRecordSavers As System.Windows.Forms.ComboBox
    Friend WithEvents lblValidRecordsDestination As System.Windows.Forms.Label
    Friend WithEvents rbSaveToFile As System.Windows.Forms.RadioButton
    Friend WithEvents txtSaveTo As System.Windows.Forms.TextBox
    Friend WithEvents btnNewRecordSaver As FlatFileChecker.RoundButton
    Friend WithEvents lblEvaluatedSaveToPath As System.Windows.Forms.Label
    Friend WithEvents btnEvalSaveTo As System.Windows.Forms.Button
    Friend WithEvents chkSaveValid As System.Windows.Forms.CheckBox
End Class
