<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ThesaurusesForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ThesaurusesForm))
        Me.grdVariables = New System.Windows.Forms.DataGridView()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colFile = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDeilmiter = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.txtHelp = New System.Windows.Forms.TextBox()
        Me.lnkTheaurus = New System.Windows.Forms.LinkLabel()
        CType(Me.grdVariables, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdVariables
        '
        Me.grdVariables.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grdVariables.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdVariables.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.colFile, Me.colDeilmiter})
        Me.grdVariables.Location = New System.Drawing.Point(12, 67)
        Me.grdVariables.Name = "grdVariables"
        Me.grdVariables.Size = New System.Drawing.Size(526, 135)
        Me.grdVariables.TabIndex = 0
        '
        'colName
        '
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        '
        'colFile
        '
        Me.colFile.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFile.HeaderText = "File"
        Me.colFile.Name = "colFile"
        '
        'colDeilmiter
        '
        Me.colDeilmiter.HeaderText = "Delimiter"
        Me.colDeilmiter.Name = "colDeilmiter"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(463, 218)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 26)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(382, 218)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 26)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        '
        'txtHelp
        '
        Me.txtHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHelp.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtHelp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHelp.Location = New System.Drawing.Point(12, 5)
        Me.txtHelp.Multiline = True
        Me.txtHelp.Name = "txtHelp"
        Me.txtHelp.ReadOnly = True
        Me.txtHelp.Size = New System.Drawing.Size(526, 56)
        Me.txtHelp.TabIndex = 5
        Me.txtHelp.Text = resources.GetString("txtHelp.Text")
        '
        'lnkTheaurus
        '
        Me.lnkTheaurus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkTheaurus.AutoSize = True
        Me.lnkTheaurus.Location = New System.Drawing.Point(460, 39)
        Me.lnkTheaurus.Name = "lnkTheaurus"
        Me.lnkTheaurus.Size = New System.Drawing.Size(60, 13)
        Me.lnkTheaurus.TabIndex = 6
        Me.lnkTheaurus.TabStop = True
        Me.lnkTheaurus.Text = "Read More"
        '
        'ThesaurusesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(550, 256)
        Me.Controls.Add(Me.lnkTheaurus)
        Me.Controls.Add(Me.txtHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grdVariables)
        Me.Name = "ThesaurusesForm"
        Me.Text = "Thesaurus Files"
        CType(Me.grdVariables, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grdVariables As System.Windows.Forms.DataGridView
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDeilmiter As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents txtHelp As System.Windows.Forms.TextBox
    Friend WithEvents lnkTheaurus As System.Windows.Forms.LinkLabel
End Class
