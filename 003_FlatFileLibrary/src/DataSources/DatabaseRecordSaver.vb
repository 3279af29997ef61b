' Writes records into a database table through OleDb, with one positional parameter per field
' mapping. A saver is built from its XML definition or from explicit names. Initiate must run
' before any save: it resolves the connection, builds the INSERT command and its parameters, binds
' each mapping to its source column, and opens the connection. SaveRecord and both SaveLine
' overloads then fill the parameters in mapping order and execute the command once per record.
' Close or Dispose release the connection and the command.
Imports FlatFileLibrary.DataSources
Imports System.Text
Imports System.Data.OleDb
Imports System.Xml
Imports System.Xml.XPath

Namespace DataSources
    ''' <summary> Saves records to a Database. </summary>
    Public Class DatabaseRecordSaver : Inherits RecordSaver : Implements IDisposable

#Region " New(), Instance variables and Properties "

        ''' <summary>
        ''' Key into Schema.Connections; the connection object is looked up lazily by this name.
        ''' </summary>
        Private _connectionName As String
        ''' <summary> Connection Name that is related to a connection in Connections collection. </summary>
        Private _connection As Connection

        ''' <summary>
        ''' Created in Initiate; its parameters line up one to one, by position, with the entries of
        ''' _fields.
        ''' </summary>
        Private _command As OleDbCommand
        Private _table_name As String

        ''' <summary>
        ''' Built once per Initiate by BuidlInsertStatement and used as the command text.
        ''' </summary>
        Private _insert_statement As String

        Public Sub New(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema)
            Dim defintionNavigator As XPathNavigator = definition.CreateNavigator

            ' The Connection, Table and Name attributes read here are the ones GetNode writes
            ' back, so a definition round-trips.
            _connectionName = defintionNavigator.GetAttribute("Connection", "")
            _table_name = defintionNavigator.GetAttribute("Table", "")
            AliasName = defintionNavigator.GetAttribute("Name", "")
            Me.Schema = schema

            ' The navigator moves to the first child; the mapping collection then turns each
            ' element child of that node into one FieldMapping.
            defintionNavigator.MoveToFirstChild()

            _fields = New FieldMappingCollection(defintionNavigator, schema, Me)
        End Sub

        Private _Header As String()
        Private Property Header() As String()
            Get
                Return _Header
            End Get
            Set(ByVal value As String())
                _Header = value
            End Set
        End Property

        ''' <summary>
        ''' Does nothing, so header lines passed to a database saver are dropped.
        ''' </summary>
        Public Overrides Sub WriteHeader(ByVal line As String)

        End Sub

        ''' <summary>
        ''' _fields is not created here, so Mapping must be assigned before Initiate, a save or
        ''' GetNode.
        ''' </summary>
        Public Sub New(ByVal aliasName As String, ByVal connection As String, ByVal tableName As String, ByVal schema As FlatFileSchema)
            Me.AliasName = aliasName
            Me._table_name = tableName
            Me._connectionName = connection
            Me.Schema = schema
        End Sub

        Public Property TableName() As String
            Get
                Return _table_name
            End Get
            Set(ByVal value As String)
                _table_name = value
            End Set
        End Property

        Private _fields As FieldMappingCollection
        Public Property Mapping() As FieldMappingCollection
            Get
                Return _fields
            End Get
            Set(ByVal value As FieldMappingCollection)
                _fields = value
            End Set
        End Property
        Public Shadows Property Connection() As Connection
            Get
                ' Resolved from the schema on first read and cached; Initiate later replaces it
                ' with a fresh lookup by name.
                If _connection Is Nothing Then
                    _connection = Schema.Connections(Me._connectionName)
                End If

                Return _connection
            End Get
            Set(ByVal value As Connection)
                _connection = value
                ' Keeps the name in step, so a later Initiate looks up the same connection and
                ' GetNode writes its name.
                Me._connectionName = value.Name
            End Set
        End Property

#End Region

#Region " Close(), AddRow "
        ''' <summary> Close the connection that was opened or attached for writing to a database. </summary>
        Public Overrides Sub Close()
            MyBase.Close()
            ' The command is disposed only when a connection exists; the two are created together
            ' in Initiate.
            If _connection IsNot Nothing Then
                _connection.Close()
                If _command IsNot Nothing Then
                    _command.Dispose()
                End If
            End If
        End Sub

        Public Sub SaveRow(ByVal row As Integer)

        End Sub

#End Region

#Region "SaveRecord(IList<string>), SaveLine(string), SaveLine(string, int)"

        ''' <summary> SaveRecord using a list of strings. </summary>
        ''' <param name="record"> Array of strings to be saved. </param>
        Public Overrides Sub SaveRecord(ByVal record As System.Collections.Generic.IList(Of String))
            ' Parameters are filled by position, in the same order BuidlInsertStatement added
            ' them, so the n-th mapping feeds the n-th '?'.
            Dim index As Integer = 0
            Dim val As Object
            For Each f As FieldMapping In _fields
                val = f.Value(record)
                If val Is Nothing Then
                    ' A missing value becomes DBNull.Value, which is how an OleDb parameter
                    ' carries a database NULL.
                    val = DBNull.Value
                End If
                _command.Parameters(index).Value = val
                index += 1
            Next

            Try
                _command.ExecuteNonQuery()
            Catch ex As OleDbException
                ' The error is traced and then rethrown, so the caller still sees the failure.
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to save record to database due to OleDb error:" + ex.Message)
                Throw
            End Try

        End Sub


        Public Overrides Sub SaveLine(ByVal line As String)
            Dim array_line As String()

            ' Only flat-file sources can split a raw line into fields; any other source type
            ' throws.
            Select Case Me.DataSource.SourceType
                Case SourceType.FlatFile
                    array_line = DirectCast(DataSource, FlatFile).SplitLine(line)

                    SaveRecord(array_line)
                Case Else
                    Throw New NotImplementedException("SaveLine Function should not be called for non Flat File sources.")
            End Select
        End Sub

        ''' <summary>
        ''' Each value is taken from the mapping's source column indexed by row; the line argument
        ''' is not read here.
        ''' </summary>
        Public Overrides Sub SaveLine(ByVal line As String, ByVal row As Integer)
            Dim index As Integer = 0
            Dim val As Object
            For Each f As FieldMapping In _fields
                val = f.SourceColumn(row)
                If val Is Nothing Then
                    val = DBNull.Value
                End If
                _command.Parameters(index).Value = val
                index += 1
            Next

            Try
                _command.ExecuteNonQuery()
            Catch ex As OleDbException
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to save record to database due to OleDb error:" + ex.Message)
                Throw
            End Try

        End Sub

#End Region

#Region " Initiate(DataSource), BuidlInsertStatement() "
        ''' <summary> Open a database connection, and create a SQL statement. </summary>
        ''' <param name="sourceTable"></param>
        ''' <exception cref="InvalidOperationException">
        ''' <para>SourceTable is not set.</para>
        ''' </exception>
        Friend Overrides Sub Initiate(ByVal sourceTable As DataSource)
            MyBase.Initiate(sourceTable)

            ' Looked up again on every Initiate, which replaces any connection cached by the
            ' Connection property.
            _connection = Schema.Connections(Me._connectionName)

            ' The command must exist before BuidlInsertStatement, which adds the parameters to it.
            _command = New OleDbCommand

            BuidlInsertStatement()
            ' Binds each mapping to the source's column by name; FieldMapping.Value relies on that
            ' column for the field index.
            For Each f As FieldMapping In _fields
                f.Initiate(sourceTable)
            Next

            _command.CommandText = _insert_statement
            _command.Connection = _connection.InnerConnection
            ' The connection opens last, after the command is fully set up.
            _connection.Open()

        End Sub
        ''' <summary>
        ''' For mappings A and B on table T this yields "INSERT INTO T(A,B) VALUES ( ?, ?)", with
        ''' each column name passed through ProperFieldName, and it adds two parameters.
        ''' </summary>
        Private Sub BuidlInsertStatement()
            Dim statement As New StringBuilder
            statement.Append("INSERT INTO " + _table_name + "(")
            Dim first As Boolean = True
            For Each f As FieldMapping In _fields
                If first Then
                    first = False
                Else
                    statement.Append(",")
                End If
                statement.Append(TableColumn.ProperFieldName(f.DbColumnName))
            Next
            statement.Append(") VALUES (")
            first = True
            Dim index As Integer = 0
            For Each f As FieldMapping In _fields
                If first Then
                    first = False
                Else
                    statement.Append(",")
                End If
                statement.Append(" ?")
                Dim param As New OleDbParameter

                ' Each parameter takes the mapping's OleDbType; a size is set only when FieldSize
                ' is positive, so the default of -1 leaves it unset.
                param.OleDbType = Me._fields(index).FieldType
                If (Me._fields(index).FieldSize > 0) Then
                    param.Size = Me._fields(index).FieldSize
                End If
                Me._command.Parameters.Add(param)
                index += 1
            Next
            statement.Append(")")
            Me._insert_statement = statement.ToString()
        End Sub
#End Region

#Region " GetNode(XmlDocument) As XmlNode, Protected Overridable Dispose(bool)"
        Public Overrides Function GetNode() As System.Xml.XmlNode

            Dim node As XmlNode = MyBase.GetNode()
            ' Reading Connection here may trigger the lazy lookup, so the schema must contain the
            ' named connection.
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Connection", Me.Connection.Name)
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Table", Me.TableName)
            node.AppendChild(Me.Mapping.GetNode())

            Return node

        End Function

        ''' <summary>
        ''' Set after the first call, so later Dispose calls do nothing.
        ''' </summary>
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        ''' <summary> Closes the connection and releases the command. </summary>
        ''' <param name="disposing"></param>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The disposing flag is not checked: the connection and command are released either
            ' way.
            If Not Me.disposedValue Then
                If _connection IsNot Nothing Then
                    _connection.Close()
                End If
                If Me._command IsNot Nothing Then
                    Me._command.Dispose()
                End If
                _connection = Nothing
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        ''' <summary> Releases the resources of this record saver. </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            ' Dispose has already cleaned up, so the finalizer is skipped.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary> Get a RecordSaverType of this recordsaver. </summary>
        ''' <value> RecordSaverType.Database </value>
        ''' <returns> RecordSaverType.Database </returns>
        Public Overrides ReadOnly Property RecordSaverType() As RecordSaverType
            Get
                ' XmlName maps this to the element name "DatabaseRecordSaver", the same name
                ' Create uses to build this class.
                Return FlatFileLibrary.DataSources.RecordSaverType.Database
            End Get
        End Property
    End Class
End Namespace
