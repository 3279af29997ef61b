' Checks whether a query returns any rows and whether that matches an expected presence or absence
' held in one Boolean flag. The constructors set the base query and that flag. Cardinality maps
' the flag to Exists or NotExists and back, and CommandResult runs the command and compares its
' outcome with the flag. AppendAttributes writes the flag as the Exists attribute that the XML
' constructor parses.
Imports System.Xml.XPath
Imports System.Data.OleDb

    ''' <summary>
    ''' Check that data exists in Database file
    ''' </summary>
    ''' <remarks></remarks>
Public Class ExistsQueryChecker
    Inherits QueryChecker

    Protected Sub New(ByVal connection As Connection, ByVal tableName As String, ByVal exists As Boolean)
        MyBase.New(connection, tableName)
        _exists = exists
    End Sub

    Public Sub New(ByVal connection As Connection, ByVal tableName As String, ByVal exists As Boolean, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)
        MyBase.New(connection, tableName, parent, column)
        _exists = exists
    End Sub

    Public Sub New(ByVal connection As Connection, ByVal templateName As String, ByVal queryName As String, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn, ByVal exists As Boolean)
        MyBase.New(connection, templateName, queryName, parent, column)
        _exists = exists
    End Sub

    Public Sub New(ByVal xmlDefinition As System.Xml.XPath.IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)
        MyBase.New(xmlDefinition, parent, column)
        Dim ruleXml As XPathNavigator = xmlDefinition.CreateNavigator()
        ' GetAttribute yields an empty string when Exists is absent, so Boolean.Parse throws
        ' FormatException; only True or False, in any letter case, are accepted.
        Dim exists As Boolean = Boolean.Parse(ruleXml.GetAttribute("Exists", ""))
        _exists = exists
    End Sub

    Overrides Property Cardinality() As CardinalityType
        Get
            If _exists Then
                Return CardinalityType.Exists
            Else
                Return CardinalityType.NotExists
            End If
        End Get
        Set(ByVal value As CardinalityType)
            ' Any other CardinalityType leaves the flag unchanged.
            If value = CardinalityType.Exists Then
                _exists = True
            ElseIf value = CardinalityType.NotExists Then
                _exists = False
            End If
        End Set
    End Property

    Protected Overrides ReadOnly Property CommandResult() As Boolean
        Get
            Dim reader As OleDbDataReader = Nothing
            Try
                reader = Command.ExecuteReader
                ' Read is True when at least one row came back, so the rule passes when that
                ' matches the flag: with Exists False and no rows, False = False gives True.
                Return (_exists = reader.Read)
            Catch ex As FormatException
                Return False
            Finally
                ' The reader is closed on every exit path, including the returns inside the Try.
                If reader IsNot Nothing Then reader.Close()
            End Try
        End Get
    End Property

    Overrides ReadOnly Property SelectClause() As String
        Get
            ' The EXISTS subquery is left open, so the text appended after this clause must
            ' continue it and close the parenthesis.
            Return My.Settings.ExistsQuerySelect + " WHERE EXISTS (SELECT * "
        End Get
    End Property

    Protected Property Exists() As Boolean
        Get
            Return _exists
        End Get
        Set(ByVal value As Boolean)
            _exists = value
        End Set
    End Property

    Protected Overrides Sub AppendAttributes(ByVal definition As System.Xml.XPath.XPathNavigator)
        If Cardinality = CardinalityType.Exists Then
            definition.CreateAttribute("", "Exists", "", "True")
        Else
            definition.CreateAttribute("", "Exists", "", "False")
        End If
    End Sub
#Region "Private properties"
    Private _exists As Boolean
#End Region

End Class
