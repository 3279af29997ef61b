' Shows a Windows Forms dialog that creates or edits one flat-file data source, either delimited
' or fixed-position, inside a schema. The constructors fill the controls from a chosen path, from
' stored name, alias and path parts, or from an existing FlatFile. When an existing file is
' edited, the file type is locked. Save checks the input and that the alias is unique in the
' schema, then closes with OK. The caller then reads Datasource, which creates the file through
' FlatFileCreator if none exists yet and copies the control values into it. Preview and
' fixed-column definition also read Datasource while the dialog is still open, so _file, _schema
' and _isNewFile are shared by all these paths.
Imports FlatFileLibrary.DataSources
Imports FlatFileLibrary
Imports System.IO

Public Class FileForm
    Implements IDataSourceForm


    ''' <summary>
    ''' Holds the data source being edited. It is Nothing for a new file until Datasource creates
    ''' it, and btnPreviewColumns sets it back to Nothing afterwards.
    ''' </summary>
    Private _file As FlatFile
    Private _path As String
    Private _schema As FlatFileSchema
    ''' <summary>
    ''' Stays True unless the form was built from an existing FlatFile. btnSave_Click uses it to
    ''' choose which alias uniqueness check to run.
    ''' </summary>
    Private _isNewFile As Boolean = True
    ''' <summary>
    ''' Constructor for the UI
    ''' </summary>
    Public Sub New(ByVal schema As FlatFileSchema)

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        gbDelimiter.Visible = False
        ' The schema is used for the alias uniqueness lookup, passed to FlatFileCreator, and
        ' handed to rsRecordSaver on load.
        _schema = schema

    End Sub

    ''' <summary>
    ''' Prefills the form from a chosen file. The alias defaults to the file name without its
    ''' extension, so "C:\data\orders.csv" gives the alias "orders".
    ''' </summary>
    Public Sub New(ByVal filePath As String, ByVal files As FlatFileSchema)
        Me.New(files)
        _path = filePath
        txtFile.Text = _path
        txtAlias.Text = IO.Path.GetFileNameWithoutExtension(_path)
    End Sub

    ''' <summary>
    ''' Rebuilds the file field from stored parts. For example, path "data", name "a.txt" and
    ''' hasPath True give "data\a.txt". That path is not rooted, so the label reads "Relative Path:"
    ''' and the schema's default path is shown.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal fileAlias As String, ByVal path As String, ByVal hasPath As Boolean, ByVal schema As FlatFileSchema)
        Me.New(schema)
        txtAlias.Text = fileAlias
        ' Nothing or an empty path skips the separator. Any other path gets a trailing backslash
        ' so that path & name forms a full path.
        If String.IsNullOrEmpty(path) Then
        ElseIf path(Len(path) - 1) <> "\"c Then
            path = path & "\"
        End If

        ' The default-path field appears whenever the file field does not hold an absolute path,
        ' because that value is then read against the schema path.
        Dim showDefaultPathField As Boolean
        If hasPath Then
            txtFile.Text = path & name
            If IO.Path.IsPathRooted(path) Then
                showDefaultPathField = False
                lblFile.Text = "File Path:"
            Else
                showDefaultPathField = True
                lblFile.Text = "Relative Path:"
            End If
        Else
            showDefaultPathField = True
            txtFile.Text = name
            lblFile.Text = "File Name:"
        End If

        If showDefaultPathField Then
            txtDefaultPath.Text = schema.Path
        End If

        ' Keeps the label right-aligned 6 pixels left of the text box after its text, and so its
        ' width, changes.
        lblFile.Left = txtFile.Left - 6 - lblFile.Width

        txtDefaultPath.Visible = showDefaultPathField
        lblDefaultPath.Visible = showDefaultPathField
    End Sub

    ''' <summary>
    ''' Constructor for the form when editing the object
    ''' </summary>
    Public Sub New(ByVal file As FlatFile)
        Me.New(file.Name, file.AliasName, file.Path, file.HasPath, file.Schema)
        _file = file
        ' Marks the form as editing, so Save accepts the file keeping its own alias.
        _isNewFile = False
        ckbHasHeader.Checked = file.HasHeader
        ckbLookup.Checked = file.IsLookup
        txtComment.Text = file.Comment
        If TypeOf file Is DelimitedFile Then
            Dim delFile As DelimitedFile = DirectCast(file, DelimitedFile)
            rbDelimited.Checked = True
            Delimiter = delFile.Delimiter
            txtQualifier.Text = delFile.Qualifier
            ' The other file-type radio is disabled because Datasource casts _file to the type
            ' that is selected. That cast must match the object's actual class.
            rbFixedPosition.Enabled = False
            chkAllowCarriageReturn.Checked = file.AllowCarriageReturn
            ' Carriage returns can only be allowed while a qualifier is set.
            ' txtQualifier_TextChanged and Datasource enforce the same rule.
            chkAllowCarriageReturn.Enabled = txtQualifier.Text.Length > 0
        Else
            rbFixedPosition.Checked = True
            rbDelimited.Enabled = False
            ' Any file that is not a DelimitedFile is treated here as a FixedPositionFile.
            Dim fixFile As FixedPositionFile = TryCast(file, FixedPositionFile)
            txtLineMatch.Text = fixFile.MatchRegExp
        End If
        grpSaveValidTo.Enabled = True
    End Sub

    ''' <summary>
    ''' Separator character that separates values in a value delimited file.
    ''' </summary>
    Public Property Delimiter() As String
        Get
            ' Maps the selected separator radio to its character. With Other selected it returns
            ' whatever is typed in txtDelimiter.
            If rbComma.Checked Then
                Return ","
            ElseIf rbPipe.Checked Then
                Return "|"
            ElseIf rbTab.Checked Then
                Return vbTab.ToString
            Else
                Return txtDelimiter.Text
            End If
        End Get
        Set(ByVal value As String)
            ' Clears the custom text first. Comma, tab and pipe select their radios, and any other
            ' value, empty included, selects Other with that text.
            txtDelimiter.Text = Nothing
            Select Case value
                Case ","
                    rbComma.Checked = True
                Case vbTab.ToString
                    rbTab.Checked = True
                Case "|"
                    rbPipe.Checked = True
                Case Else
                    rbOther.Checked = True
                    txtDelimiter.Text = value
            End Select
        End Set
    End Property

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim result As DialogResult = ofdFile.ShowDialog(Me)
        If result = DialogResult.OK Then
            txtFile.Text = ofdFile.FileName
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        CloseForm(System.Windows.Forms.DialogResult.Cancel)
    End Sub

    Private Sub txtFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFile.TextChanged
        ' Save is enabled only while the file field holds text.
        If FormValidations.TextInField(txtFile) = False Then
            btnSave.Enabled = False
        Else
            btnSave.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Type of the file
    ''' </summary>
    Public ReadOnly Property FileType() As EnumFileType
        Get
            If rbDelimited.Checked Then
                Return EnumFileType.Delimited
            Else
                Return EnumFileType.Fixed
            End If
        End Get
    End Property

    Private Sub rbtDelimited_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDelimited.CheckedChanged

        ' Switching the type swaps the delimiter controls for the fixed-position ones and enables
        ' Save again.
        ShowDelimitedFields(True)
        btnSave.Enabled = True
    End Sub

    Private Sub rbtFixedPosition_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFixedPosition.CheckedChanged
        ' Shows the fixed-position controls (line match and column definition) instead of the
        ' delimiter ones.
        ShowDelimitedFields(False)
        btnSave.Enabled = True
    End Sub

    Private Sub ShowDelimitedFields(ByVal isVisible As Boolean)
        txtDelimiter.Visible = isVisible
        gbDelimiter.Visible = isVisible
        lblQualifier.Visible = isVisible
        txtQualifier.Visible = isVisible
        chkAllowCarriageReturn.Visible = isVisible
        btnDefineFixedColumns.Visible = Not isVisible
        txtLineMatch.Visible = Not isVisible
        lblLineMatch.Visible = Not isVisible
    End Sub

    ''' <summary>
    ''' With OK, the input is checked again, and if column names should be loaded from a file that
    ''' does not exist the user is asked first. Answering No leaves the dialog open. Cancel closes
    ''' without any checks.
    ''' </summary>
    Private Sub CloseForm(ByVal result As DialogResult)
        Select Case result
            Case DialogResult.OK
                If AllDataProvided() Then
                    If chkGetColumnNames.Checked AndAlso Not File.Exists(txtFile.Text) Then
                        Dim answer As MsgBoxResult = MsgBox("File does not exists. Do you want to continue without loading column names from template?", MsgBoxStyle.YesNo, "File does not exist")
                        If answer = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If
                Else
                    Exit Sub
                End If
            Case DialogResult.Cancel
        End Select

        Me.DialogResult = (result)
        Me.Close()

    End Sub

    ''' <summary>
    ''' A new file fails if any data source in the schema already has the alias. An edited file may
    ''' keep its own alias under a case-insensitive match; for example, renaming "Orders" to
    ''' "ORDERS" passes without a lookup. Any other alias is looked up.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If Not AllDataProvided() Then Exit Sub
        Dim unique As Boolean = True
        If _isNewFile AndAlso _schema IsNot Nothing Then
            If _schema.DataSource(txtAlias.Text) IsNot Nothing Then
                unique = False
            End If
        ElseIf _file.AliasName.ToUpper = txtAlias.Text.ToUpper Then
            'ok
        Else
            If _schema.DataSource(txtAlias.Text) IsNot Nothing Then
                unique = False
            End If
        End If


        If unique Then
            CloseForm(System.Windows.Forms.DialogResult.OK)
        Else
            errFile.SetError(txtAlias, "File with this name already exists in the schema")
        End If

    End Sub


    ''' <summary>
    ''' Runs the checks in order and returns False at the first failure. An alias containing a dot,
    ''' such as "orders.csv", is rejected. On success the error marks are cleared.
    ''' </summary>
    Private Function AllDataProvided() As Boolean
        If CustomGeneralFunctions.RequiredTextBoxCheck(txtAlias) = False Then Return False
        If txtAlias.Text Like "*.*" Then
            txtAlias.Focus()
            errFile.SetError(Me.txtAlias, "Wrong charachters.")
            Return False
        End If
        If rsRecordSaver.AllDataProvided = False Then
            Return False
        End If
        If FormValidations.ValueInTextField(txtFile) = False Then
            Return False
        End If
        If rbDelimited.Checked = False And rbFixedPosition.Checked = False Then
            rbDelimited.Focus()
            errFile.SetError(gbFileType, "File type is not selected")
            Return False
        End If

        ' Choosing Other requires the delimiter text to be filled.
        If rbOther.Checked Then
            If CustomGeneralFunctions.RequiredTextBoxCheck(txtDelimiter) Then
                errFile.Clear()
                Return True
            End If
            errFile.SetError(txtDelimiter, "Delimiter must be provided.")
            Return False
        End If
        errFile.Clear()
        Return True
    End Function

    ''' <summary>
    ''' Joins the default path and the file field, appending "/" to the text box itself if it is
    ''' missing. For example, "C:\in" and "a.txt" become "C:\in/a.txt". It is used only when
    ''' FlatFileCreator builds a new file.
    ''' </summary>
    Private ReadOnly Property Path As String
        Get
            If String.IsNullOrEmpty(txtDefaultPath.Text) = False Then
                If txtDefaultPath.Text Like "*/" = False Then
                    txtDefaultPath.Text &= "/"
                End If
                Return txtDefaultPath.Text & txtFile.Text
            Else
                Return txtFile.Text
            End If
        End Get
    End Property
     
    ''' <summary>
    ''' Datasource that this form represents
    ''' </summary>
    Public ReadOnly Property Datasource() As DataSource Implements IDataSourceForm.Datasource
        Get
            ' Returns an object while the dialog is open (None) or after OK, but Nothing after
            ' Cancel. Once _file exists, later calls reuse it.
            If DialogResult = Windows.Forms.DialogResult.OK Or DialogResult = Windows.Forms.DialogResult.None Then
                If _file Is Nothing Then
                    If String.IsNullOrEmpty(Path) = False Then
                        _file = FlatFileCreator.Create(Path, FileType, txtAlias.Text, _schema)
                    Else
                        Return Nothing
                    End If
                Else
                    ' For an existing file, loading column names is switched off so its header is
                    ' not read again.
                    chkGetColumnNames.Checked = False
                End If


                With _file
                    If String.IsNullOrEmpty(txtFile.Text) = False Then
                        Dim filePath As String = txtFile.Text
                        .Name = IO.Path.GetFileName(filePath)
                        ' Paths not starting with "\\" are split with GetDirectoryName. UNC paths
                        ' drop any trailing backslash and are cut at the last one, so
                        ' "\\srv\share\a.txt" gives Path "\\srv\share".
                        If filePath Like "\\*" = False Then
                            .Path = IO.Path.GetDirectoryName(filePath)
                        Else
                            If filePath Like "*\" Then filePath = filePath.Substring(0, filePath.Length - 1)
                            .Path = filePath.Substring(0, filePath.LastIndexOf("\"c))
                        End If

                    End If

                    ' All control values are copied on every call, so repeated reads reflect the
                    ' latest edits.
                    .ValidSaver = rsRecordSaver.RecordSaver
                    .AliasName = txtAlias.Text
                    .HasHeader = ckbHasHeader.Checked
                    .IsLookup = ckbLookup.Checked
                    .Comment = txtComment.Text
                End With

                ' The cast follows the selected type. For a new file, _file was created with that
                ' same type.
                If FileType = EnumFileType.Delimited Then
                    Dim file As DelimitedFile = DirectCast(_file, DelimitedFile)
                    file.Delimiter = Delimiter
                    file.Qualifier = txtQualifier.Text
                    ' The carriage return setting is kept only while a qualifier enables the
                    ' checkbox; otherwise it is forced to False.
                    If chkAllowCarriageReturn.Enabled Then
                        _file.AllowCarriageReturn = chkAllowCarriageReturn.Checked
                    Else
                        _file.AllowCarriageReturn = False
                    End If
                ElseIf FileType = EnumFileType.Fixed Then
                    Dim file As FixedPositionFile = DirectCast(_file, FixedPositionFile)
                    ' An empty line-match box leaves any earlier expression on the file unchanged.
                    If String.IsNullOrEmpty(txtLineMatch.Text) = False Then
                        file.MatchRegExp = txtLineMatch.Text
                    End If
                End If

                ' The header is read from the raw file field, not from the combined Path.
                If chkGetColumnNames.Checked Then
                    _file.GetHeaderFromFile(txtFile.Text)
                End If
                Return _file
            End If
            Return Nothing
        End Get
    End Property

    Private Sub txtAlias_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAlias.TextChanged
        CustomGeneralFunctions.RequiredTextBoxCheck(txtAlias)

    End Sub

    Private Sub txtDelimiter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelimiter.TextChanged
        ' Typing a delimiter selects Other automatically.
        If CustomGeneralFunctions.RequiredTextBoxCheck(txtDelimiter) Then
            rbOther.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Hides the comment help overlay if a comment is already present. It also gives the record
    ''' saver the schema and the file, which is Nothing for a new one.
    ''' </summary>
    Private Sub frmFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If String.IsNullOrEmpty(txtComment.Text) = False Then
            txtCommentHelp.Visible = False
        End If
        If rbFixedPosition.Checked Then
            btnDefineFixedColumns.Visible = True
        End If
        rsRecordSaver.Schema = _schema
        rsRecordSaver.Source = _file
    End Sub

    Private Sub chkGetColumnNames_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGetColumnNames.CheckedChanged
    End Sub

    Private Sub rbOther_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOther.CheckedChanged
        If rbOther.Checked Then
        Else
            ' Choosing one of the fixed separators clears any custom delimiter text.
            txtDelimiter.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Builds the data source through Datasource to preview it. For a new file, the created object
    ''' is then discarded, so a later read creates it again from the current type and path.
    ''' </summary>
    Private Sub btnPreviewColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreviewColumns.Click
        Dim newFile As Boolean = False
        If _file Is Nothing Then newFile = True
        If AllDataProvided() Then
            Dim frm As New PreviewDataForm(Me.Datasource)
            frm.ShowDialog(Me)
            If newFile Then
                _file = Nothing
            End If
        End If
    End Sub

    Private Sub txtQualifier_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQualifier.TextChanged
        chkAllowCarriageReturn.Enabled = txtQualifier.Text.Length > 0
    End Sub

    Private Sub txtComment_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.GotFocus
        txtCommentHelp.Visible = False
    End Sub

    Private Sub txtComment_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtComment.Resize
        GuiMethods.RoundControl(txtComment)
    End Sub

    ''' <summary>
    ''' Clicking the help overlay hides it and moves focus into the comment box under it.
    ''' </summary>
    Private Sub txtAddDescriptionHelp_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtCommentHelp.MouseClick
        txtCommentHelp.Visible = False
        txtComment.Focus()
    End Sub

    Private Sub txtComment_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtComment.TextChanged
    End Sub

    ''' <summary>
    ''' Needs an alias and a sample file path before it builds the fixed-position file through
    ''' Datasource. _file is not reset here, so Datasource later returns the same object that was
    ''' passed to the definition dialog.
    ''' </summary>
    Private Sub btnDefineColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefineFixedColumns.Click
        If String.IsNullOrEmpty(txtAlias.Text) Then
            errFile.SetError(txtAlias, "Please provide alias name.")
            Exit Sub
        End If
        If String.IsNullOrEmpty(txtFile.Text) Then
            errFile.SetError(txtFile, "Please provide path to the sample fixed position file.")
            Exit Sub
        End If

        Dim fileToDefine As FixedPositionFile = DirectCast(Datasource, FixedPositionFile)
        Dim form As New DefineFixedWidthFileForm(fileToDefine)
        form.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Lets a caller show its own message, such as a conflict it found, on the alias field.
    ''' </summary>
    Public Sub SetError(ByVal message As String) Implements IDataSourceForm.SetError
        errFile.SetError(txtAlias, message)
    End Sub

    ''' <summary>
    ''' Shows the dialog again modally, keeping all current field values and _file.
    ''' </summary>
    Public Function Reopen(ByVal owner As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult Implements IDataSourceForm.Reopen
        Return Me.ShowDialog(owner)
    End Function

End Class
