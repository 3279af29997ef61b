' A RequiredChecker variant that reports its type and rule name as Empty. It writes itself as an
' Empty XML element carrying its Where and Action parts, and its row checking is inherited
' unchanged.
Imports System.Xml

Public Class EmptyChecker
    Inherits RequiredChecker


    ''' <summary>
    ''' Takes parent before column, the reverse of the base constructor's order.
    ''' </summary>
    Public Sub New(ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)
        MyBase.New(column, parent)
    End Sub

#Region "IXMLManageable Members"

    Friend Overrides Function GetNode() As System.Xml.XmlNode
        Dim nx As XmlElement = _
            Document.CreateElement("Empty", "")
        Me.AppendWhereXml(nx.CreateNavigator)
        Me.AppendActionXml(nx.CreateNavigator)
        Return nx
    End Function

#End Region

#Region "Idatarule members"
    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Empty
        End Get
    End Property
    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Empty"
        End Get
    End Property
#End Region
End Class
