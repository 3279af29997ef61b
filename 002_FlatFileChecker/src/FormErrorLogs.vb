''' <summary>
''' Shows a flat file schema's data-error and execution log locations in two editable text boxes and
''' lets the user preview either one as a full path through the schema's GetFullPath. After OK
''' closes the dialog, the caller reads the edited text through the two read-only properties. A null
''' schema leaves both boxes empty, and any preview then shows an error message.
''' </summary>
Public Class FormErrorLogs

    ''' <summary>
    '''     Flat file schema reference.
    ''' </summary>
    Private _schema As FlatFileLibrary.FlatFileSchema

    ''' <summary>
    '''     Creates a new instance of FormErrorLogs object.
    ''' </summary>
    ''' <param name="schema">Flat file schema.</param>
    Public Sub New(ByVal schema As FlatFileLibrary.FlatFileSchema)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me._schema = schema
        If Me._schema IsNot Nothing Then
            Me.txtDataErrors.Text = Me._schema.DataErrorsLog
            Me.txtExecErrors.Text = Me._schema.ExecutionLog
        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles btnOK.Click
        ' Setting DialogResult on a modal form closes it and returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Public ReadOnly Property DataLog() As String
        Get
            ' Returns the box's current text, which may differ from the schema's original value.
            Return Me.txtDataErrors.Text
        End Get
    End Property

    Public ReadOnly Property ExecutionLog() As String
        Get
            Return Me.txtExecErrors.Text
        End Get
    End Property

    Private Sub btnExecErrEval_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles btnExecErrEval.Click
        Try
            ' Any exception from path evaluation is caught and shown in the label instead of
            ' escaping the click handler.
            Me.lblExecErrorsEval.Text = Me._schema.GetFullPath(txtExecErrors.Text)
        Catch ex As Exception
            Me.lblExecErrorsEval.Text = "Could not evaluate path because of the error: " & ex.Message
        End Try
    End Sub

    Private Sub btnDataErrEval_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles btnDataErrEval.Click
        Try
            Me.lblDataErrEval.Text = Me._schema.GetFullPath(txtDataErrors.Text)
        Catch ex As Exception
            Me.lblDataErrEval.Text = "Could not evaluate path because of the error " & ex.Message
        End Try
    End Sub
End Class
