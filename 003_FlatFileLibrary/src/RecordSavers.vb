' Writes parsed flat-file lines to a target. RecordSaver.Create picks a concrete saver from the
' element name of an XML definition. Initiate then binds the saver to its source DataTable,
' SaveLine runs once per line, and Close runs at the end. DatabaseRecordSaver builds a single
' parameterised INSERT in Initiate, with positional ? markers in the same order as its field
' mappings, and SaveLine fills those parameters by position before executing. DummyRecordSaver
' overrides SaveLine, WriteHeader and Close with empty bodies.
Imports System.Data.OleDb
Imports System.Xml.XPath

Public Class DatabaseRecordSaver

    Inherits RecordSaver
    Implements IDisposable

    ''' <summary>
    ''' Schema given at construction; Initiate looks up the named connection in its Connections
    ''' collection.
    ''' </summary>
    Private _schema As FlatFileSchema

    Private _connectionName As String
    ''' <summary>
    ''' Stays Nothing until Initiate runs; Close and Dispose check it before closing.
    ''' </summary>
    Private _connection As Connection

    ''' <summary>
    ''' Created in Initiate. BuidlInsertStatement adds its parameters in mapping order, and SaveLine
    ''' assigns values by that same index.
    ''' </summary>
    Private _command As OleDbCommand

    Private _table_name As String
    Private _insert_statement As String

    Private _fields As FieldMappings

    Private _Header() As String

    Private Property Header() As String()
        Get
            Return _Header
        End Get
        Set(ByVal value As String())

            _Header = value
        End Set

    End Property

    ''' <summary>
    ''' Header lines are not sent to the database, so the body is empty.
    ''' </summary>
    Public Overrides Sub WriteHeader(ByVal line As String)
    End Sub
    ''' <summary>
    ''' Reads the Connection, Table and Name attributes from the saver element, then builds the
    ''' field mappings from the navigator's position after moving to the first child.
    ''' </summary>
    Public Sub New(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema)
        Dim recordSaverDefinition As XPathNavigator = definition.CreateNavigator()

        _connectionName = recordSaverDefinition.GetAttribute("Connection", "")

        _table_name = recordSaverDefinition.GetAttribute("Table", "")

        AliasName = recordSaverDefinition.GetAttribute("Name", "")

        _schema = schema

        ' FieldMappings selects Mapping children of the node the navigator is on now, so Mapping
        ' elements are read one level below this first child. If there is no child,
        ' MoveToFirstChild returns False and the navigator stays on the saver element.
        recordSaverDefinition.MoveToFirstChild()

        _fields = New FieldMappings(recordSaverDefinition)

    End Sub
    Public Sub New(ByVal connection As String, ByVal tableName As String, ByVal schema As FlatFileSchema)
        Throw New NotImplementedException("DatabaseRecordSaver.New(String,String())")
    End Sub

    ''' <summary>
    ''' The base call clears DataSource first. The connection is closed and the command disposed
    ''' only if Initiate has assigned a connection.
    ''' </summary>
    Public Overrides Sub Close()
        MyBase.Close()
        If Not _connection Is Nothing Then
            _connection.Close()
            _command.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Splits the line with the flat file's own SplitLine, then sets parameter i from the i-th
    ''' mapping's Value over the split fields. This relies on BuidlInsertStatement having added one
    ''' parameter per mapping, in the same order. With three mappings, the command holds three ?
    ''' markers, and parameters 0, 1 and 2 receive the first, second and third mapping's values.
    ''' </summary>
    Public Overrides Sub SaveLine(ByVal line As String)

        Dim iParameter As Integer = 0
        Dim values() As String

        Dim mapping As FieldMapping
        Dim rows As Integer
        ' Only flat-file sources can be split into fields; any other source type throws before any
        ' parameter is touched.
        Select Case Me.DataSource.SourceType
            Case FlatFileLibrary.SourceType.FlatFile
                values = CType(DataSource, FlatFile).SplitLine(line)

            Case Else
                Throw New NotImplementedException("SaveLine Function should not be called for non Flat File sources.")
        End Select

        For Each mapping In _fields
            _command.Parameters(iParameter).Value = mapping.Value(values)
            iParameter += 1
        Next
        ' An OleDb failure is traced when the error switch allows it and is then rethrown as is,
        ' so the caller still receives the original exception.
        Try
            rows = _command.ExecuteNonQuery()

        Catch ex As System.Data.OleDb.OleDbException
            Trace.WriteLineIf( _
                              GlobalErr.DefaultSwitch.TraceError, _
                              "Failed to save record to database due to OleDb error:" & ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here. The base call records the source table, and the command must exist
    ''' before BuidlInsertStatement adds parameters to it. Each mapping then reads its column format
    ''' from the source table. The connection is opened last.
    ''' </summary>
    Friend Overrides Sub Initiate(ByVal sourceTable As DataTable)
        MyBase.Initiate(sourceTable)


        _connection = _schema.Connections.Item(_connectionName)


        _command = New OleDbCommand()
        BuidlInsertStatement()

        For Each mapping As FieldMapping In _fields
            mapping.GetSourceColumnFormat(sourceTable)
        Next

        _command.CommandText = _insert_statement

        _command.Connection = _connection.Connection

        _connection.Open()


    End Sub

    ''' <summary>
    ''' Makes two passes over the mappings. The first writes the column names, with ProperFieldName
    ''' bracketing names that contain spaces. The second writes one ? per mapping and adds a
    ''' matching typed parameter. Columns A and My Col on table T give INSERT INTO T(A,[My Col])
    ''' VALUES ( ?, ?).
    ''' </summary>
    Private Sub BuidlInsertStatement()
        Dim cmdText As New System.Text.StringBuilder()
        ' Reset to True before each list, so the first item gets no leading comma.
        Dim bMoveToColon As Boolean
        Dim parm As OleDbParameter

        Dim iIndex As Integer

        cmdText.Append("INSERT INTO " & _table_name & "(")
        bMoveToColon = True

        For Each mp As FieldMapping In Me._fields

            If bMoveToColon Then
                bMoveToColon = False
            Else
                cmdText.Append(",")
            End If

            cmdText.Append(TableColumn.ProperFieldName(mp.DbColumnName))

        Next

        cmdText.Append(") VALUES (")
        bMoveToColon = True
        iIndex = 0

        For Each mp As FieldMapping In Me._fields
            If bMoveToColon Then
                bMoveToColon = False
            Else
                cmdText.Append(",")
            End If

            cmdText.Append(" ?")

            parm = New OleDbParameter

            ' Item(iIndex) is the same mapping as mp, because the indexer and the enumerator read
            ' the same list in order.
            parm.OleDbType = Me._fields.Item(iIndex).FieldType
            ' A FieldSize of zero or less leaves the parameter at its default size.
            If (Me._fields.Item(iIndex).FieldSize > 0) Then parm.Size = Me._fields.Item(iIndex).FieldSize
            Me._command.Parameters.Add(parm)
            iIndex += 1
        Next

        cmdText.Append(")")

        _insert_statement = cmdText.ToString()

    End Sub

    ' Implement IDisposable.
    ' Do not make this method Overridable.
    ' A derived class should not be able to override this method.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' This object will be cleaned up by the Dispose method.
        ' Therefore, you should call GC.SupressFinalize to
        ' take this object off the finalization queue
        ' and prevent finalization code for this object
        ' from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Closes the connection at most once, guarded by disposedValue, then drops the reference. The
    ''' command and DataSource are left as they are.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If Not Me._connection Is Nothing Then
                Me._connection.Close()
            End If
            Me._connection = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Private disposedValue As Boolean ' To detect redundant calls
#End Region

End Class
''' <summary>
''' Ordered list of field mappings, one per Mapping element, in document order. The indexer and the
''' enumerator both read this list, so positions line up with the INSERT parameters.
''' </summary>
Friend Class FieldMappings
    Implements IEnumerable(Of FieldMapping)

    Private _fields As List(Of FieldMapping)
    Private _hash As Dictionary(Of Integer, FieldMapping)

    Public Sub New(ByVal definition As IXPathNavigable)
        Dim recordMapping As XPathNavigator = definition.CreateNavigator()

        Me._hash = New Dictionary(Of Integer, FieldMapping)()
        Me._fields = New List(Of FieldMapping)()

        ' Only children named Mapping with no namespace are taken; other child elements are
        ' ignored.
        Dim mappings As XPathNodeIterator = recordMapping.SelectChildren("Mapping", "")

        For Each fieldDefinition As XPathNavigator In mappings
            Me._fields.Add(New FieldMapping(fieldDefinition))
        Next

    End Sub


    Default Public Property Item(ByVal Index As Integer) As FieldMapping

        Get
            Return Me._fields.Item(Index)

        End Get
        Set(ByVal Value As FieldMapping)
            Me._fields.Item(Index) = Value
        End Set
    End Property

    Public ReadOnly Property FieldMapping(ByVal IndexInFile As Integer) As FieldMapping
        Get
            Return Me._hash.Item(IndexInFile)
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of FieldMapping) Implements System.Collections.Generic.IEnumerable(Of FieldMapping).GetEnumerator
        Return Me._fields.GetEnumerator()
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me._fields.GetEnumerator()
    End Function

End Class


''' <summary>
''' Base saver. Initiate sets DataSource and Close clears it.
''' </summary>
Public MustInherit Class RecordSaver
    Private _name As String
    Private _DataSource As DataTable


    Public MustOverride Sub SaveLine(ByVal line As String)

    Public MustOverride Sub WriteHeader(ByVal line As String)

    Protected Sub New()

    End Sub

    Public Overridable Sub Close()

        Me.DataSource = Nothing

    End Sub

    ''' <summary>
    ''' Chooses a saver by the definition node's element name. DatabaseRecordSaver also receives the
    ''' schema for connection lookup, FileRecordSaver receives only the definition, and any other
    ''' name throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function Create(ByVal definition As XPathNavigator, ByVal schema As FlatFileSchema) As RecordSaver

        Dim recordSaverDefinition As XPathNavigator = definition.CreateNavigator()


        Select Case (recordSaverDefinition.Name)
            Case "DatabaseRecordSaver"
                Return New DatabaseRecordSaver(definition, schema)

            Case "FileRecordSaver"

                Return New FileRecordSaver(definition)
            Case Else
                Throw New ArgumentOutOfRangeException("Failed to match " & recordSaverDefinition.Name & " to existing records savers.")

        End Select

    End Function

    Public Overridable Property AliasName() As String
        Get
            Return _name
        End Get

        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    Friend Property DataSource() As DataTable
        Get
            Return _DataSource
        End Get
        Set(ByVal Value As DataTable)
            _DataSource = Value
        End Set

    End Property


    ''' <summary>
    ''' Overrides call this first so that DataSource is set before any SaveLine.
    ''' </summary>
    Friend Overridable Sub Initiate(ByVal sourceTable As DataTable)
        DataSource = sourceTable

    End Sub

    Public Overridable Sub SetHeader(ByVal header As ICollection(Of String))

    End Sub


End Class

''' <summary>
''' Close is overridden without calling the base, so a DataSource set by Initiate stays assigned.
''' </summary>
Public Class DummyRecordSaver
    Inherits RecordSaver

    Public Sub New()

    End Sub

    Public Overrides Sub SaveLine(ByVal line As String)

    End Sub

    Public Overrides Sub Close()

    End Sub

    Public Overrides Sub WriteHeader(ByVal line As String)

    End Sub


End Class
