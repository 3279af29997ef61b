' Holds the connections of one FlatFileSchema and guards their names and their removal. Adding by
' name or by XML definition refuses a name that Exists already finds, while adding a ready
' Connection object skips that check. Removal first scans every data source's columns for Query
' rules that use the connection and refuses if one does. Lookup by name throws when the name is
' empty or not found, and Close closes each held connection.
#If Not xDebug Then
#Const xDebug = True
#End If

Option Explicit On 
Option Strict On

Imports System.Xml.XPath
Imports FlatFileLibrary.DataSources
Imports [Lib] = FlatFileLibrary

''' <summary>
''' Collection of connection objects used in the schema
''' </summary>
''' <remarks></remarks>
Public Class ConnectionCollection

    Implements IEnumerable(Of Connection)

    Private _connections As New List(Of Connection)
    Private _owner As FlatFileSchema


    Public Sub New(owner As FlatFileSchema)
        _owner = owner
    End Sub

#Region "custom methods"

    ''' <summary>
    ''' Throws ArgumentException when any Query rule in any data source column uses a connection
    ''' with the same name; Connection.Remove turns that into OperationCanceledException.
    ''' </summary>
    Public Overloads Sub Remove(item As Connection)

        For Each col As DataSource In _owner.DataSources
            For Each scol As TableColumn In col.SourceColumns
                ' Each source column is cast to DataColumn to reach its checks, and only Query
                ' rules are cast to QueryChecker and compared by connection name.
                For Each chk As IDataRule In CType(scol, DataColumn).Checks.Checks
                    If chk.Type = DataRuleType.Query Then
                        If CType(chk, QueryChecker).Connection.Name = item.Name Then
                            Throw New ArgumentException("Connection is used in Query rule and cannot be deleted.", "item")
                        End If
                    End If
                Next
            Next
        Next

        _connections.Remove(item)
    End Sub

    Public ReadOnly Property Schema As FlatFileSchema
        Get
            Return _owner
        End Get
    End Property

#End Region

#Region " default Collection implementation "

    Public ReadOnly Property Count() As Integer
        Get
            Return _connections.Count
        End Get
    End Property


    ''' <summary>
    ''' Reads the Name and ConnectionString attributes and passes them to the name-checked Add, so a
    ''' duplicate name throws.
    ''' </summary>
    Public Overloads Sub Add(ByVal xmlDefinition As IXPathNavigable)
        Dim nav As XPathNavigator = xmlDefinition.CreateNavigator()

        Add(nav.GetAttribute("Name", ""), nav.GetAttribute("ConnectionString", ""))
    End Sub

    Public Overloads Sub Add(ByVal name As String, ByVal connectionString As String)
        If Exists(name) Then Throw New ArgumentException("Connection with this name already exists: " & name & ".", "name")
        Dim connection As New Connection(name, connectionString, Me)
        _connections.Add(connection)
    End Sub

    ''' <summary>
    ''' Appends the object as given, with no duplicate-name check.
    ''' </summary>
    Public Overloads Sub Add(ByVal connection As Connection)
        _connections.Add(connection)
    End Sub

    Default ReadOnly Property Connection(ByVal name As String) As Connection
        Get
            If String.IsNullOrEmpty(name) Then
                Throw New ArgumentException("Connection name should not be empty")
            End If

            For Each con As Connection In _connections
                If con.Name = name Then
                    Return con
                End If
            Next

            ' Unlike Exists, a name that is not found throws here instead of returning False.
            Throw New ArgumentException("Connection with name = " & name & " was not found in the Flat File Schema")
        End Get
    End Property


    Public Function Exists(ByVal name As String) As Boolean
        ' Null or empty names count as absent, so Add never rejects them as duplicates.
        If String.IsNullOrEmpty(name) Then
            Return False
        End If
        For Each con As Connection In _connections
            If con.Name = name Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Sub Close()
        For Each con As Connection In Me
            con.Close()
        Next
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of Connection) Implements IEnumerable(Of Connection).GetEnumerator
        Return _connections.GetEnumerator
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _connections.GetEnumerator
    End Function
#End Region

End Class
