Imports FlatFileLibrary

''' <summary>
''' The schema's named database connections: add one, change its connection string, remove one.
''' Changes go straight to the schema's collection.
''' </summary>
Public Class ConnectionsForm
    ''' <summary>
    ''' Holds the collection passed to the constructor, and every handler below changes it in place.
    ''' The form has no separate save or cancel step, so MainForm sees each add, change or remove as
    ''' soon as it happens.
    ''' </summary>
    Private _connections As ConnectionCollection

    ''' <summary>
    ''' This constructor is private, so the form can only be built with a collection. The public
    ''' constructor chains here to run the designer setup before it stores the collection.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal connections As ConnectionCollection)
        Me.New()
        _connections = connections
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the collection after each add or remove, so the list mirrors the
    ''' collection. The items are the Connection objects themselves, shown by their ToString, and
    ''' the selection handlers cast them back.
    ''' </summary>
    Private Sub PopulateList()
        lstConnections.Items.Clear()
        For Each conn As Connection In _connections
            lstConnections.Items.Add(conn)
        Next
    End Sub

    Private Sub ConnectionsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopulateList()
    End Sub

    Private Sub lstConnections_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstConnections.SelectedIndexChanged
        Dim conn As Connection = TryCast(lstConnections.SelectedItem, Connection)
        ' SelectedItem is Nothing when no item is selected, for example right after PopulateList
        ' clears the list. In that case the text boxes keep what they hold.
        If conn Is Nothing Then Exit Sub
        txtName.Text = conn.Name
        txtConnectionString.Text = conn.ConnectionString
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        errProvider.Clear()
        If Not FormValidations.TextInField(txtName) Then
            errProvider.SetError(txtName, "Please provide the connection name.")
            Exit Sub
        End If
        Try
            ' The collection refuses an entry by throwing ArgumentException. Its message is shown
            ' beside the name field, and the list is not rebuilt.
            _connections.Add(txtName.Text, txtConnectionString.Text)
        Catch ex As ArgumentException
            errProvider.SetError(txtName, ex.Message)
            Exit Sub
        End Try
        PopulateList()
        ' Selecting the last item raises SelectedIndexChanged, which copies that item's name and
        ' string into the text boxes. The test relies on this selection: btnChange then acts on
        ' the connection just added.
        lstConnections.SelectedIndex = lstConnections.Items.Count - 1
    End Sub

    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Dim conn As Connection = TryCast(lstConnections.SelectedItem, Connection)
        If conn Is Nothing Then Exit Sub
        ' Only the connection string is changed; txtName is not read. A connection can only be
        ' renamed by removing it and adding it again.
        conn.ConnectionString = txtConnectionString.Text
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim conn As Connection = TryCast(lstConnections.SelectedItem, Connection)
        If conn Is Nothing Then Exit Sub
        errProvider.Clear()
        Try
            ' Remove may refuse with ArgumentException; the tests expect this for a connection
            ' that a rule's query uses. The message is set on the list, and the list is left as it
            ' was.
            _connections.Remove(conn)
        Catch ex As ArgumentException
            errProvider.SetError(lstConnections, ex.Message)
            Exit Sub
        End Try
        PopulateList()
    End Sub

    ''' <summary>
    ''' The form is shown modeless, where the button's DialogResult does not close it.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
