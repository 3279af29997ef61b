' Dialog for creating or editing an OleDb data source that belongs to a schema. The schema-only
' constructor starts a new source, and the source constructor fills in the existing alias,
' connection and table. Reading Datasource builds or updates the source from the current control
' values, so callers should read it after the dialog returns OK. The connection list is rebuilt
' from the schema's Connections on load and after the connections dialog, keeping the current
' selection.
Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources

Public Class OleDbSourceForm
    Implements IDataSourceForm

    Private _source As OleDbDataSource
    Private _schema As FlatFileSchema
    ''' <summary>
    ''' Both public constructors chain through here, so controls exist before any field or control
    ''' is set.
    ''' </summary>
    Private Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal schema As FlatFileSchema)
        Me.New()
        Me._schema = schema
    End Sub
    Public Sub New(ByVal source As OleDbDataSource)
        Me.New(source.Schema)
        Me._source = source
        Me.txtAlias.Text = source.AliasName

        ' The list must be filled before SelectedItem is set, because the combo can only select an
        ' item it already holds.
        Me.PopulateConnections()
        Me.cmbConnection.SelectedItem = source.Connection

        Me.txtTable.Text = source.TableName
    End Sub
    Public Sub SetError(ByVal message As String) Implements IDataSourceForm.SetError

    End Sub
    Public ReadOnly Property Datasource() As DataSource Implements IDataSourceForm.Datasource
        Get
            Dim selectedConnection As Connection = Me.cmbConnection.SelectedItem
            ' The first read with no existing source creates one, and later reads update that same
            ' instance.
            If Me._source Is Nothing Then
                Me._source = New OleDbDataSource(Me.txtTable.Text, Me._schema, selectedConnection)
            Else
                Me._source.AliasName = Me.txtAlias.Text
                Me._source.Connection = selectedConnection
                Me._source.TableName = Me.txtTable.Text
            End If
            Me._source.ValidSaver = Me.dsDataSaver.RecordSaver
            ' Set for both branches because the OleDbDataSource constructor used above takes no
            ' alias.
            Me._source.AliasName = Me.txtAlias.Text
            Return Me._source
        End Get
    End Property
    Private Sub PopulateConnections()
        Dim item As Connection
        ' Keeps the current choice across the Clear below, so refreshing the list does not reset
        ' what the user picked.
        Dim previousSelection As Object = Nothing
        If Not Me.cmbConnection.SelectedItem Is Nothing Then
            previousSelection = Me.cmbConnection.SelectedItem
        End If
        Me.cmbConnection.Items.Clear()
        For Each item In Me._schema.Connections
            Me.cmbConnection.Items.Add(item)
        Next
        Me.cmbConnection.SelectedItem = previousSelection
    End Sub
    Public Function Reopen(ByVal owner As Form) As DialogResult Implements IDataSourceForm.Reopen
        Return Me.ShowDialog(owner)
    End Function
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' If any required field check fails, the dialog stays open and DialogResult is left
        ' unchanged.
        If Me.AllDataProvided() Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Function AllDataProvided() As Boolean
        If CustomGeneralFunctions.RequiredTextBoxCheck(Me.txtAlias) AndAlso CustomGeneralFunctions.RequiredComboBoxCheck(Me.cmbConnection) AndAlso CustomGeneralFunctions.RequiredTextBoxCheck(Me.txtTable) Then
            Return True
        End If
        Return False
    End Function
    Private Sub AddConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddConnection.Click
        ' The dialog works on the schema's Connections collection, and the list is rebuilt
        ' afterwards to show any changes.
        Using dialog As New ConnectionsForm(Me._schema.Connections)
            dialog.ShowDialog(Me)
        End Using
        Me.PopulateConnections()
    End Sub
    Private Sub frmOleDbSource_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The saver always gets the schema but gets a source only when an existing one is being
        ' edited.
        Me.dsDataSaver.Schema = Me._schema
        If Not Me._source Is Nothing Then
            Me.dsDataSaver.Source = Me._source
        End If
        Me.PopulateConnections()
    End Sub
End Class
