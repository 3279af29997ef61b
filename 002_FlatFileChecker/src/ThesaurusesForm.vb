''' <summary>
''' Lets the user edit a flat-file schema's list of thesauruses in a grid, with one row per entry
''' and columns for name, file path and delimiter. On load the grid is cleared and filled from the
''' schema's Synonyms. OK checks that each entered row has all three cells, builds a new collection
''' from the rows and copies it into the schema's list. Any failure is shown on the grid and the
''' dialog stays open. Cancel closes without touching the schema.
''' </summary>
Public Class ThesaurusesForm
    ''' <summary>
    ''' The caller's schema, whose Synonyms list is changed in place on OK, so the caller sees the
    ''' new entries through its own reference.
    ''' </summary>
    Private _schema As FlatFileLibrary.FlatFileSchema
    Public Sub New(ByVal schema As FlatFileLibrary.FlatFileSchema)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Me._schema = schema
    End Sub
    Private ReadOnly Property Synonyms() As FlatFileLibrary.ThesaurusCollection
        Get
            Dim result As New FlatFileLibrary.ThesaurusCollection(_schema)
            ' The loop ends at RowCount - 2, which leaves out the grid's last row (the blank entry
            ' row). With three rows, rows 0 and 1 become thesauruses.
            For i As Integer = 0 To grdVariables.RowCount - 2
                Dim name As String = _
                    grdVariables.Rows(i).Cells(0).Value.ToString
                Dim file As String = _
                    grdVariables.Rows(i).Cells(1).Value.ToString
                ' Only the first character of the delimiter cell is kept. Empty cell text makes
                ' Chars(0) throw, and btnOK_Click catches that.
                Dim delim As Char = _
                    grdVariables.Rows(i).Cells(2).Value.ToString.Chars(0)
                result.Add(New FlatFileLibrary.Thesaurus(name, file, delim))
            Next
            Return result
        End Get
    End Property
    Private ReadOnly Property AllValuesProvided As Boolean
        Get
            ' Checks rows in order and stops at the first missing cell, so only one error shows at
            ' a time. Cells holding empty text pass this check.
            For i As Integer = 0 To grdVariables.RowCount - 2
                If grdVariables.Rows(i).Cells(0).Value Is Nothing Then
                    errProvider.SetError(grdVariables, _
                                         "Synonyms' names should not be blank")
                    Return False
                ElseIf grdVariables.Rows(i).Cells(1).Value Is Nothing Then
                    errProvider.SetError(grdVariables, _
                                         "File path should not be blank")
                    Return False
                ElseIf grdVariables.Rows(i).Cells(2).Value Is Nothing Then
                    errProvider.SetError(grdVariables, _
                                         "Delimiter should not be blank")
                    Return False
                End If
            Next
            Return True
        End Get
    End Property
    Private Sub PopulateGrid()
        For Each synonym As FlatFileLibrary.Thesaurus In _schema.Synonyms
            Dim index As Integer = grdVariables.Rows.Add()
            grdVariables.Rows(index).Cells(0).Value = synonym.Name
            grdVariables.Rows(index).Cells(1).Value = synonym.File
            grdVariables.Rows(index).Cells(2).Value = synonym.Delimiter
        Next
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnOK.Click
        If Me.AllValuesProvided Then
            Try
                ' The grid's rows are read before the schema's list is cleared, so a row that
                ' cannot be read leaves the schema's synonyms as they were.
                Dim synonyms As FlatFileLibrary.ThesaurusCollection = Me.Synonyms
                _schema.Synonyms.Clear()
                For Each synonym As FlatFileLibrary.Thesaurus In synonyms
                    _schema.Synonyms.Add(synonym)
                Next
            Catch ex As Exception
                ' The message is shown on the grid and the form stays open, so the user can
                ' correct the rows and press OK again.
                errProvider.SetError(grdVariables, ex.Message)
                Exit Sub
            End Try

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub SynonymsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        ' Clearing first leaves the grid holding only the schema's entries.
        Me.grdVariables.Rows.Clear()
        Me.PopulateGrid()
    End Sub
    Private Sub lnkTheaurus_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkTheaurus.LinkClicked
        Process.Start("http://blog.example/2010/05/match-synonym-values-via-custom.html")
    End Sub
End Class
