' Lets the user pick where a data source's valid records are saved: nowhere, a text file path, or
' a database record saver taken from the schema's saver list. The Source and Schema properties are
' the inputs. Setting Source loads its ValidSaver into the controls through the RecordSaver
' setter, and setting Schema refills the saver combo. The RecordSaver getter reads the current
' control state back into a saver object. Creating or editing a database mapping goes through a
' modal DbRecordSaverForm, after which the combo is refreshed or updated.
Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources
Public Class DataSaverControl

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal source As DataSource)
        Me.New()
        Me.Source = source
    End Sub

    Private Sub DataSaverControl_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' With no Source, the control starts in file mode with the saved default path instead of
        ' loading an existing saver.
        If Source Is Nothing Then
            chkSaveValid.Checked = True
            rbSaveToFile.Checked = True
            txtSaveTo.Text = My.Settings.DefaultSaveToPath
        End If
        ' Mono does not move anchored controls that are hidden while the control is resized. The
        ' designer puts the mapping button where the Evaluate button is, so the distance between
        ' them is what the hidden mapping controls missed.
        Dim missed As Integer = btnEvalSaveTo.Left - btnEditMapping.Left
        ' For example, with the Evaluate button at Left 400 and the mapping button at 300, missed
        ' is 100. The New button moves right 100, the combo grows 100 wider, and the mapping
        ' button is placed 5 pixels past the New button.
        btnNewRecordSaver.Left += missed
        cmbDbRecordSavers.Width += missed
        btnEditMapping.Left = btnNewRecordSaver.Right + 5

        PopulateRecordsavers()
    End Sub

    Private _source As DataSource
    Private _schema As FlatFileSchema

    ''' <summary>
    ''' Rebuilds the combo from the schema's savers and then reselects the source's ValidSaver. It
    ''' runs on Load and on every Schema assignment, so either order of setting Schema and Source
    ''' ends with that saver selected.
    ''' </summary>
    Private Sub PopulateRecordsavers()
        cmbDbRecordSavers.Items.Clear()
        If Schema IsNot Nothing Then
            Dim findSaver As DataSources.RecordSaver
            For Each findSaver In _schema.RecordSavers
                cmbDbRecordSavers.Items.Add(findSaver)
            Next
        End If
        If Source IsNot Nothing Then
            cmbDbRecordSavers.SelectedItem = Source.ValidSaver
        End If
    End Sub

    ''' <summary>
    ''' Flat files resolve the path through their own GetFullPath, other sources through their
    ''' table's schema, and with no Source the control's Schema is used. Any exception, including a
    ''' NullReferenceException when the needed Schema is Nothing, is shown in a message box instead
    ''' of propagating.
    ''' </summary>
    Private Sub btnEvalSaveTo_Click(sender As System.Object, e As System.EventArgs) Handles btnEvalSaveTo.Click
        Dim Ex As Exception
        Try
            If Source IsNot Nothing Then
                If Source.SourceType = DataSources.SourceType.flatfile Then
                    lblEvaluatedSaveToPath.Text = CType(Source, DataSources.FlatFile).GetFullPath(txtSaveTo.Text)
                Else
                    lblEvaluatedSaveToPath.Text = CType(Source, DataSources.Table).Schema.GetFullPath(txtSaveTo.Text)
                End If
            Else
                lblEvaluatedSaveToPath.Text = Schema.GetFullPath(txtSaveTo.Text)
            End If
        Catch Ex
            MsgBox(Ex.Message)
        End Try
    End Sub

    Private Sub cmbDbRecordSavers_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbDbRecordSavers.SelectedIndexChanged
        btnEditMapping.Visible = cmbDbRecordSavers.SelectedIndex >= 0
    End Sub

    ''' <summary>
    ''' Nothing happens without a Source. After OK the list is rebuilt first, and the returned saver
    ''' is added to both schema and combo only if no saver with its alias exists. With a duplicate
    ''' alias the new saver is dropped.
    ''' </summary>
    Private Sub btnNewRecordSaver_Click(sender As System.Object, e As System.EventArgs) Handles btnNewRecordSaver.Click
        If Source IsNot Nothing Then
            Dim f As New DbRecordSaverForm(Source)
            f.ShowDialog(Me)
            If f.DialogResult = Windows.Forms.DialogResult.OK Then
                PopulateRecordsavers()
                Dim newSaver As FlatFileLibrary.DataSources.RecordSaver = f.RecordSaver
                If Not Schema.RecordSavers.Exists(newSaver.AliasName) Then
                    Schema.RecordSavers.Add(newSaver)
                    cmbDbRecordSavers.Items.Add(newSaver)
                End If
            Else
                PopulateRecordsavers()
            End If
        End If
    End Sub

    ''' <summary>
    ''' OK reselects the returned saver. An Abort result, a deleted saver, removes the selected
    ''' mapping from this list only; the schema is left unchanged here.
    ''' </summary>
    Private Sub btnEditMapping_Click(sender As System.Object, e As System.EventArgs) Handles btnEditMapping.Click
        If Source IsNot Nothing Then

            Dim f As New DbRecordSaverForm(Me.Source, cmbDbRecordSavers.SelectedItem)
            f.ShowDialog(Me)
            Select Case f.DialogResult
                Case Windows.Forms.DialogResult.OK
                    cmbDbRecordSavers.SelectedItem = f.RecordSaver
                Case Windows.Forms.DialogResult.Abort
                    cmbDbRecordSavers.Items.Remove(cmbDbRecordSavers.SelectedItem)
            End Select
        End If
    End Sub

    Friend Property Schema() As FlatFileSchema
        Get
            Return _schema
        End Get
        Set(ByVal value As FlatFileSchema)
            ' Assigning the schema immediately repopulates the combo, even before the control is
            ' loaded.
            _schema = value
            PopulateRecordsavers()
        End Set
    End Property

    Friend Property Source() As DataSource
        Get
            Return _source
        End Get
        Set(ByVal value As DataSource)
            ' Nothing unticks the save option. Otherwise the source's current ValidSaver is pushed
            ' into the controls through the RecordSaver setter.
            _source = value
            If value IsNot Nothing Then
                RecordSaver = value.ValidSaver
            Else
                chkSaveValid.Checked = False
            End If
        End Set
    End Property

    Public Property RecordSaver() As DataSources.RecordSaver
        Get
            ' Unticked, or file mode with an empty path, yields a DummyRecordSaver. File mode
            ' builds a new FileRecordSaver on every call, and database mode returns the selected
            ' combo item, which is Nothing when no item is selected.
            If chkSaveValid.Checked Then
                If rbSaveToFile.Checked Then
                    If Not String.IsNullOrEmpty(txtSaveTo.Text) Then
                        Return New FileRecordSaver(txtSaveTo.Text, Schema)
                    Else
                        Return New DataSources.DummyRecordSaver
                    End If
                Else
                    Return CType(cmbDbRecordSavers.SelectedItem, DataSources.RecordSaver)
                End If
            Else
                Return New DataSources.DummyRecordSaver
            End If
        End Get
        Set(ByVal value As DataSources.RecordSaver)
            ' Checking a radio button here also runs that button's CheckedChanged handler. A Dummy
            ' value only unticks the checkbox and leaves the file or database choice as it was.
            Select Case value.RecordSaverType
                Case DataSources.RecordSaverType.Database
                    chkSaveValid.Checked = True
                    rbDatabase.Checked = True
                    btnEvalSaveTo.Visible = False
                    btnEvalSaveTo.Enabled = False
                    ' Selects the source's ValidSaver rather than value, and the two are the same
                    ' object when this is called from the Source setter.
                    cmbDbRecordSavers.SelectedItem = Source.ValidSaver
                Case DataSources.RecordSaverType.TextFile
                    chkSaveValid.Checked = True
                    rbSaveToFile.Checked = True
                    btnEvalSaveTo.Visible = True
                    btnEvalSaveTo.Enabled = True
                    Dim fileSaver As FileRecordSaver = DirectCast(value, FileRecordSaver)
                    txtSaveTo.Text = fileSaver.Path
                Case DataSources.RecordSaverType.Dummy
                    chkSaveValid.Checked = False
            End Select
        End Set
    End Property

    Private Sub rbFile_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbSaveToFile.CheckedChanged
        ' CheckedChanged fires for the radio being cleared as well, so each handler acts only when
        ' its own button becomes checked.
        If rbSaveToFile.Checked Then
            btnNewRecordSaver.Visible = False
            btnEvalSaveTo.Visible = True
            btnEditMapping.Visible = False
            txtSaveTo.Visible = True
            lblValidRecordsDestination.Visible = True
            lblValidRecordsDestination.Text = "File Path"
            cmbDbRecordSavers.Visible = False
            lblEvaluatedSaveToPath.Visible = True
        End If
    End Sub

    Private Sub rbDatabase_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbDatabase.CheckedChanged
        If rbDatabase.Checked Then
            btnEvalSaveTo.Visible = False
            txtSaveTo.Visible = False
            lblEvaluatedSaveToPath.Visible = False
            ' Mapping controls appear only for a Source with at least one source column, read
            ' through the Source's Table form. Otherwise they are hidden and disabled.
            If Source Is Nothing OrElse CType(Source, Table).SourceColumns.Count = 0 Then
                btnNewRecordSaver.Visible = False
                btnNewRecordSaver.Enabled = False
                cmbDbRecordSavers.Visible = False
                lblValidRecordsDestination.Visible = False
            Else
                lblValidRecordsDestination.Visible = True
                lblValidRecordsDestination.Text = "Mapping:"
                btnNewRecordSaver.Visible = True
                btnNewRecordSaver.Enabled = True
                cmbDbRecordSavers.Visible = True
                btnEditMapping.Visible = cmbDbRecordSavers.SelectedIndex >= 0
            End If
        End If
    End Sub

    Private Sub chkSaveValid_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSaveValid.CheckedChanged
        ' Only enables or disables controls. Visibility stays as the radio handlers last set it.
        Dim visible As Boolean = chkSaveValid.Checked
        cmbDbRecordSavers.Enabled = visible
        lblValidRecordsDestination.Enabled = visible
        lblEvaluatedSaveToPath.Enabled = visible
        btnNewRecordSaver.Enabled = visible
        rbDatabase.Enabled = visible
        rbSaveToFile.Enabled = visible
        txtSaveTo.Enabled = visible
        btnEditMapping.Enabled = visible
        btnEvalSaveTo.Enabled = visible
    End Sub
    Friend Function AllDataProvided() As Boolean
        ' Only database mode is checked, failing when the combo has no text as judged by
        ' FormValidations.TextInField. File mode with an empty path passes because the getter then
        ' returns a DummyRecordSaver.
        If chkSaveValid.Checked AndAlso rbDatabase.Checked AndAlso Not FormValidations.TextInField(cmbDbRecordSavers) Then Return False
        Return True
    End Function
End Class
