#If Not xDebug Then
#Const xDebug = True
#End If

Option Strict On
Option Explicit On

Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports FlatFileLibrary.CustomGeneralFunctions
Imports FlatFileLibrary.GeneralFunctions
Imports [Lib] = FlatFileLibrary

''' <summary>
''' A named OLE DB connection that belongs to a schema's ConnectionCollection.
''' </summary>
Public Class Connection

    Implements IDisposable
    Implements IHasXmlNode

    Private _connection_string As String
    Private _name As String
    Private _owner As [Lib].ConnectionCollection
    Private _connection As OleDbConnection

    Public Sub New(ByVal name As String, ByVal connectionString As String, owner As ConnectionCollection)
        _name = name
        _owner = owner
        _connection_string = connectionString
        _connection = New OleDbConnection(_connection_string)
    End Sub

    '''<summary>
    ''' Deleting 'this' connectoin from the Flat files schema's list of connectows
    '''</summary>
    '''<returns>Nothing</returns>
    Public Sub Remove()
        Try
            ' The collection throws ArgumentException when a query rule still uses this
            ' connection. That exception is rethrown here as OperationCanceledException.
            _owner.Remove(Me)

        Catch ex As ArgumentException
            Throw New OperationCanceledException("Failed to delete connection. ", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Return the name of the connection
    ''' </summary>
    ''' <returns>String</returns>
    Public Overrides Function ToString() As String
        Return _name
    End Function

    '''<summary>
    '''Initializes a new instance of the Connection class based on XML definition
    '''</summary>
    '''<param name="definition">XML Node with the description of the class, usualy from XML schema document (Flat File Schema)</param>
    '''<param name="owner">Connection Collection of the Flat files Schema this node is a part of</param>
    '''<returns>Nothing</returns>
    Public Sub New(ByVal definition As IXPathNavigable, owner As ConnectionCollection)
        Dim nav As XPathNavigator = definition.CreateNavigator
        _owner = owner
        ' A missing attribute yields an empty string. Unlike ConnectionCollection.Add, this
        ' constructor does not check whether the name is unique.
        _name = nav.GetAttribute("Name", "")
        _connection_string = nav.GetAttribute("ConnectionString", "")
        _connection = New OleDbConnection(_connection_string)
    End Sub

    Public Property ConnectionString As String
        Get
            Return _connection_string
        End Get
        Set(value As String)
            _connection_string = value
            ' Keeps the inner OleDbConnection in step with the stored string. ADO.NET refuses
            ' a new connection string while the connection is open.
            _connection.ConnectionString = value
        End Set
    End Property

    Public ReadOnly Property InnerConnection As OleDbConnection
        Get
            Return _connection
        End Get
    End Property

    Public Sub Open()
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Attempt to open the connection: " + Name, "DB Info")
        ' Calling Open on a connection that is already open does nothing.
        If _connection.State <> ConnectionState.Open Then
            Try
                _connection.Open()
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Opened connection " + Name)
            Catch ex As OleDbException
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to open connection " & Name)
                ' A bare Throw keeps the original OleDbException and its stack trace. Other
                ' exception types pass through without a trace message.
                Throw
            End Try
        End If

    End Sub

    Public Sub Close()
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Attempt to close the connection: " + Name, "DB Info")
        If _connection.State = ConnectionState.Open Then
            _connection.Close()
        End If
    End Sub

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            ' The name is checked against the owner only when it changes by more than letter
            ' case. A case-only rename is always accepted.
            If Not _name.ToUpper = value.ToUpper AndAlso _owner.Exists(value) Then
                Throw New ArgumentException("Connection with this name already exists: " & value & ".", "value")
            End If
            _name = value
        End Set
    End Property

#Region " IDisposable Support "
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If _connection IsNot Nothing Then _connection.Close()
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Return XML node representing Object instance
    ''' </summary>
    ''' <returns>XMLNode</returns>
    Public Function GetNode() As XmlNode Implements IHasXmlNode.GetNode
        ' The element is created in the schema's document but not attached. The caller decides
        ' where to insert it.
        Dim el As XmlNode = _owner.Schema.Document.CreateElement("Connection")

        XmlNodeAppendAttribute(el, "Name", Name)
        XmlNodeAppendAttribute(el, "ConnectionString", ConnectionString)
        Return el
    End Function
End Class
