' Data source backed by a table reached through a named connection of the schema. It is built from
' an XML element with Table and Connection attributes, or directly from a table name plus a
' connection or a connection name. Initiate attaches an OleDbDataLoader and numbers the columns to
' load 0, 1, 2 in order, so each row's values line up with them. Loaded rows are stored through
' AddRow, corrections are never written back, and SaveValid streams every stored row to the valid
' saver. GetNode writes Connection and Table back so the XML constructor can rebuild the source.
Option Explicit On

Imports System.Data.OleDb
Imports System.Xml.XPath

Namespace DataSources
    Public Class OleDbDataSource

        Inherits DataSource
        Implements IDisposable

        Private _Connection As Connection
        Public Property Connection() As Connection
            Get
                Return _Connection
            End Get
            Set(ByVal value As Connection)
                _Connection = value
            End Set
        End Property

        Private _TableName As String
        Public Property TableName() As String
            Get
                Return _TableName
            End Get
            Set(ByVal value As String)
                _TableName = value
            End Set
        End Property
        ''' <summary>
        ''' Throws XmlException when the schema has no Connections, or when the named connection
        ''' comes back as Nothing.
        ''' </summary>
        Public Sub New(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema)
            MyBase.New(definition, schema)
            Dim xmlData = definition.CreateNavigator
            Dim connName As String

            TableName = xmlData.GetAttribute("Table", "")
            connName = xmlData.GetAttribute("Connection", "")
            If schema.Connections IsNot Nothing Then
                Me.Connection = schema.Connections(connName)
                If Me.Connection Is Nothing Then
                    Throw New System.Xml.XmlException("Connection with name " & connName & " was not definded in the schema.")
                End If
            Else
                Throw New System.Xml.XmlException("OleDbDataSource element requires ValidationSchema to have connections.")
            End If

        End Sub

        ''' <summary>
        ''' An unknown connection name is not rejected here; whatever the Connections indexer
        ''' returns is stored.
        ''' </summary>
        Public Sub New(ByVal tableName As String, ByVal schema As FlatFileSchema, ByVal connectionName As String)
            Me.Schema = schema
            Me.Connection = Me.Schema.Connections(connectionName)
            Me.TableName = tableName
        End Sub

        Public Sub New(ByVal tableName As String, ByVal schema As FlatFileSchema, ByVal connection As Connection)
            Me.Schema = schema
            Me.Connection = connection
            Me.TableName = tableName
        End Sub


        ''' <summary>
        ''' Index and IndexInData both become the column's position in ColumnsToLoad, the same order
        ''' in which AddRecord builds each row.
        ''' </summary>
        Public Overrides Sub Initiate()
            MyBase.Initiate()
            Me.DataLoader = New OleDbDataLoader(Me)
            Dim index As Integer = 0
            For Each column As DataColumn In Me.ColumnsToLoad
                column.Index = index
                column.IndexInData = index
                index += 1
            Next
        End Sub

        ''' <summary>
        ''' Values are read by column name and converted with ToString, so a database null becomes
        ''' an empty string. Any read failure, such as a name the table lacks, is raised as
        ''' FormatTableException naming the column.
        ''' </summary>
        Friend Sub AddRecord(ByVal dataReader As OleDbDataReader)
            Dim Value As String
            Dim recordDataList As New List(Of String)

            For Each column As DataColumn In Me.ColumnsToLoad
                Try
                    Value = dataReader(column.Name).ToString()
                Catch ex As Exception
                    Throw New FormatTableException("Failed to get value from OleDb Data Source: " & column.FullName & ".")
                End Try

                recordDataList.Add(Value)
            Next

            Me.AddRow(recordDataList)
        End Sub

        ''' <summary>
        ''' Left empty: corrections are not written to the database table.
        ''' </summary>
        Public Overrides Sub ApplyCorrections()
        End Sub

        ''' <summary>
        ''' Row actions get the line back unchanged, as corrections never reach the table.
        ''' </summary>
        Friend Overrides Function ReplaceLine(ByVal line As String, ByVal row As Integer) As String
            Return line
        End Function

        ''' <summary>
        ''' Each row is rebuilt by reading every SourceColumns entry at that row index, then handed
        ''' to the saver. The saver is closed in Finally even when saving fails, and a missing saver
        ''' fails before Initiate.
        ''' </summary>
        Public Overrides Sub SaveValid()
            If Me.ValidSaver Is Nothing Then
                Throw New NullReferenceException("Valid saver must not be Nothing.")
            End If

            Try
                Me.ValidSaver.Initiate(Me)
                Dim recordData As IList(Of String)

                For rowNumber As Integer = 0 To (Me.RowsCount - 1)
                    recordData = New List(Of String)
                    For Each col As TableColumn In Me.SourceColumns
                        recordData.Add(col(rowNumber))
                    Next
                    Me.SaveRecord(recordData)
                Next
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Valid records were saved for OleDbDataSource [" + Me.AliasName + "].", "Info")
            Finally
                Me.ValidSaver.Close()
            End Try
        End Sub
        Private Sub SaveRecord(ByVal record As IList(Of String))
            Me.ValidSaver.SaveRecord(record)
        End Sub

        Public Overrides ReadOnly Property SourceType() As SourceType
            Get
                Return Global.FlatFileLibrary.DataSources.SourceType.Database
            End Get
        End Property

        Public Overrides Function GetNode() As System.Xml.XmlNode
            Dim xml As Xml.XmlNode
            xml = MyBase.GetNode()

            ' These two attributes are the ones the XML constructor reads back.
            CustomGeneralFunctions.XmlNodeAppendAttribute(xml, "Connection", Me.Connection.Name)
            CustomGeneralFunctions.XmlNodeAppendAttribute(xml, "Table", Me.TableName)
            Return xml
        End Function

#Region " IDisposable Support "
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Both Dispose paths only close the valid saver if one is set, and only on the first
            ' call.
            If Not Me.disposedValue Then
                'we need to finish work with SaveValid
                'which in our case just means close if it is not closed.
                If Me.ValidSaver IsNot Nothing Then
                    Me.ValidSaver.Close()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
