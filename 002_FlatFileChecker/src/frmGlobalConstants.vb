' Dialog for editing a schema's named constants in a two-column grid of names and values. On load
' the grid is filled from the schema. On OK, blank names are rejected first, and then the grid
' rows are rebuilt into a new collection and written back to the schema. If the schema refuses the
' collection with an ArgumentException, the message is shown and the dialog stays open.
Imports FlatFileLibrary
Public Class frmGlobalConstants
    Private _schema As FlatFileSchema

    Protected Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal schema As FlatFileSchema)
        ' The Protected parameterless constructor runs InitializeComponent first, so the controls
        ' exist before the schema is stored.
        MyClass.New()
        _schema = schema
    End Sub

    Private Sub PopulateGrid()
        Dim variable As ReplacementVariable

        For Each variable In _schema.Constants
            Dim rowID As Integer = grdVariables.Rows.Add()
            grdVariables.Rows(rowID).Cells(0).Value = variable.Name
            grdVariables.Rows(rowID).Cells(1).Value = variable.Value
        Next
    End Sub

    Private Sub GlobalConstantsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Clearing first stops rows from being duplicated if the form loads again.
        grdVariables.Rows.Clear()
        PopulateGrid()
    End Sub

    ''' <summary>
    ''' Read the rows from the grid and create a ReplacementVariableCollection
    ''' </summary>
    ''' <returns>a ReplacementVariableCollection object of all rows in the grid</returns>
    Public ReadOnly Property Constants() As ReplacementVariableCollection
        Get
            Dim c As New ReplacementVariableCollection(_schema)
            Dim name As String
            Dim value As String
            ' The last grid row is skipped. For example, RowCount 3 reads only rows 0 and 1.
            For rowIndex As Integer = 0 To grdVariables.RowCount - 2 Step 1
                Dim tmp As Object = grdVariables.Rows(rowIndex).Cells(0).Value
                name = tmp.ToString
                Dim tmp1 As Object = grdVariables.Rows(rowIndex).Cells(1).Value
                ' An empty value cell is stored as an empty string rather than Nothing.
                If tmp1 Is Nothing Then
                    value = ""
                Else
                    value = tmp1.ToString
                End If
                c.Add(New ReplacementVariable(name, value))
            Next
            Return c
        End Get
    End Property

    ''' <summary>
    ''' Check if all the name has a value
    ''' </summary>
    Private Function AllValuesProvided() As Boolean
        ' Uses the same range as Constants, so the row it skips is never flagged as blank.
        For rowIndex As Integer = 0 To grdVariables.RowCount - 2 Step 1
            If grdVariables.Rows(rowIndex).Cells(0).Value Is Nothing Then
                errProvider.SetError(grdVariables, "Variable Names should not be blank")
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Blank names are caught here first, because Constants calls ToString on every name cell.
        If AllValuesProvided() Then
            Try
                ' Assigning to Constants can raise ArgumentException. The error is shown on the
                ' grid, and DialogResult is left unset, so the dialog stays open.
                _schema.Constants = Me.Constants
            Catch ex As ArgumentException
                errProvider.SetError(grdVariables, ex.Message)
                Exit Sub
            End Try
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lnkTheaurus_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkTheaurus.LinkClicked
        ' Opens a forum page under the project website address from the application settings,
        ' using the system's default handler.
        System.Diagnostics.Process.Start(My.Settings.ProjectWebsite & "forum/viewtopic.php?f=13&t=14#p320&piwik_campaign=application-referrence")
    End Sub
End Class
