Imports System.Data.OleDb
Imports System.Xml
Imports System.Xml.XPath
''' <summary>
''' ExistsQueryChecker provides the way to check the existence of the records returned by the query.
''' </summary>
Public Class ExistsQueryChecker
    Inherits QueryChecker

    Private _exists As Boolean

    ''' <summary>
    ''' Overload constructor 
    ''' </summary>
    ''' <param name="connection">Connection should provide the way to connect to the file database.</param>
    ''' <param name="tableName">Template name should contain the name of the template xml file.</param>
    ''' <param name="exists">Exists should be set to true if the record should exist, False - otherwise.</param>
    ''' <remarks>This constructor is used to create "where" check on the connection level and identify the existence of the record.</remarks>
    Protected Sub New(ByVal connection As Connection, ByVal tableName As String, ByVal exists As Boolean)
        MyBase.New(connection, tableName)
        _exists = exists
    End Sub
    ''' <summary>
    ''' Overload constructor 
    ''' </summary>
    ''' <param name="connection">Connection should provide the way to connect to the file database.</param>
    ''' <param name="tableName">Template name should contain the name of the template xml file.</param>
    ''' <param name="exists">Exists should be set to true if the record should exist, False - otherwise.</param>
    ''' <param name="parent">The parent class that contains implementation of the IDataRule.Where property.</param>
    ''' <param name="column">Column under validation.</param>
    Public Sub New(ByVal connection As Connection, ByVal tableName As String, ByVal exists As Boolean, _
        ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(connection, tableName, parent, column)
        _exists = exists
    End Sub
    ''' <summary>
    ''' Overload constructor 
    ''' </summary>
    ''' <param name="connection">Connection should provide the way to connect to the file database.</param>
    ''' <param name="templateName">Template name should contain the name of the template xml file.</param>
    ''' <param name="queryName">Query name should contain the sql query name.</param>
    ''' <param name="parent">The parent class that contains implementation of the IDataRule.Where property.</param>
    ''' <param name="column">Column under validation.</param>
    ''' <param name="exists">Exists should be set to true if the record should exist, False - otherwise.</param>
    Public Sub New(ByVal connection As Connection, ByVal templateName As String, _
                   ByVal queryName As String, _
                   ByVal parent As IDataRule, _
                   ByVal column As DataColumn, _
                   ByVal exists As Boolean)
        MyBase.New(connection, templateName, queryName, parent, column)
        _exists = exists
    End Sub
    ''' <inheritdoc />
    ''' <remarks>
    ''' <para>The xml definition should contain the following attributes:</para>
    ''' <list type="bullet">
    ''' <item><description>
    ''' Exists
    ''' </description></item>
    ''' </list>
    ''' </remarks>
    Public Sub New(ByVal xmlDefinition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(xmlDefinition, parent, column)

        Dim nav As XPathNavigator = xmlDefinition.CreateNavigator


        ' A missing or non-boolean Exists attribute makes Boolean.Parse throw FormatException.
        ' "True" and "false" are accepted in any letter case.
        Dim exists As Boolean = Boolean.Parse(nav.GetAttribute("Exists", ""))

        _exists = exists

    End Sub
    ''' <inheritdoc />
    Public Overrides Property Cardinality() As CardinalityType
        Get
            If _exists Then
                Return CardinalityType.Exists
            Else
                Return CardinalityType.NotExists
            End If
        End Get
        Set(ByVal value As CardinalityType)
            ' Values other than Exists and NotExists are ignored, leaving the current setting
            ' unchanged.
            If value = CardinalityType.Exists Then
                _exists = True
            ElseIf value = CardinalityType.NotExists Then
                _exists = False
            End If
        End Set
    End Property

    ''' <inheritdoc/>
    Protected Overrides ReadOnly Property CommandResult() As Boolean
        Get
            Dim r As OleDbDataReader = Nothing
            Try
                r = Command.ExecuteReader()
                ' Read returns True when at least one row came back. The row passes when that
                ' matches the expected existence; for example, Exists False with a returned row
                ' fails.
                Return (_exists = r.Read())
            Catch ex As FormatException
                ' Only FormatException is turned into a failed row. Other errors propagate after
                ' the reader is closed.
                Return False
            Finally
                ' The reader is closed in Finally so that it is released on both success and
                ' error.
                If Not r Is Nothing Then
                    r.Close()
                End If
            End Try
        End Get
    End Property
    Public Overrides ReadOnly Property SelectClause() As String
        Get
            ' DUAL is a one-row table, so the wrapped query returns one row when the inner select
            ' matches anything and none otherwise.
            Return "SELECT * FROM DUAL WHERE EXISTS (SELECT * "
        End Get
    End Property
    ''' <summary>
    ''' If true, exists type of validation is used. False - otherwise.
    ''' </summary>
    ''' <value>Returns True or False</value>
    Protected Property Exists() As Boolean
        Get
            Return _exists
        End Get
        Set(ByVal value As Boolean)
            _exists = value
        End Set
    End Property
    ''' <inheritdoc />
    Protected Overrides Sub AppendAttributes(ByVal definition As XPathNavigator)
        If Cardinality = CardinalityType.Exists Then
            ' These exact strings are the ones Boolean.Parse in the XML constructor reads back.
            definition.CreateAttribute("", "Exists", "", "True")
        Else
            definition.CreateAttribute("", "Exists", "", "False")
        End If
    End Sub
End Class
