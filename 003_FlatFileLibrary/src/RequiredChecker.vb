''' <summary>
''' Checks that a column cell is filled: Evaluate fails a row whose cell is null or empty. Both
''' constructors pass the column and parent to the base and differ only in argument order. Initiate
''' only prepares the optional Where rule set, and GetNode writes a Required element with its Where
''' and Action children.
''' </summary>
Public Class RequiredChecker
    Inherits GeneralChecker

    Public Sub New(ByVal column As DataSources.DataColumn, ByVal parent As IDataRule)
        MyBase.New(column, parent)
    End Sub

    Public Sub New(ByVal parent As IDataRule, ByVal col As DataSources.DataColumn)
        MyBase.New(col, parent)
    End Sub

    Friend Overrides Function GetNode() As System.Xml.XmlNode
        Dim xElement As Xml.XmlElement = Document.CreateElement("Required", "")
        AppendWhereXml(xElement.CreateNavigator)
        AppendActionXml(xElement.CreateNavigator())
        Return xElement
    End Function

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Required
        End Get
    End Property

    Friend Overrides Sub Initiate()
        If Not Me.Where Is Nothing Then
            CType(Where, ChecksCollection).Initiate()
        End If
    End Sub

    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Return "Value is required"
        End Get
    End Property

    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        Return Not String.IsNullOrEmpty(Column.Cell(row))
    End Function

    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Required"
        End Get
    End Property
End Class
