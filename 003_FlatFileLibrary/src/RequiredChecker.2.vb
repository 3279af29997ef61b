' Flags rows whose column value is null or empty. RunChecks initiates the optional Where
' collection and then runs the base evaluation, and Evaluate(row) gives the per-row verdict.
' GetNode writes a Required element carrying the Where and Action XML, and Clone copies the rule
' for another use.
Imports System.Xml

Public Class RequiredChecker
    Inherits GeneralChecker

#Region " Initiators "

    Public Sub New(ByVal column As DataColumn, ByVal parent As IDataRule)
        MyBase.New(column, parent)
    End Sub


    ''' <summary>
    ''' Same as the other constructor with the arguments in reverse order.
    ''' </summary>
    Public Sub New(ByVal parent As IDataRule, ByVal col As DataColumn)
        MyBase.New(col, parent)
    End Sub

#End Region

#Region " Functions "

    Friend Overrides Function GetNode() As XmlNode
        Dim myElement As XmlElement
        myElement = Document.CreateElement("Required", "")
        AppendWhereXml(myElement.CreateNavigator)
        AppendActionXml(myElement.CreateNavigator)
        Return myElement
    End Function


#Region " Abstract Functions "

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.Required
        End Get
    End Property


    ''' <summary>
    ''' Makes a shallow copy, then gives it its own Where collection and Action clone, so the copy's
    ''' conditions and action are separate from the original's. The Column reference is shared.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim result As RequiredChecker
        result = CType(MyBase.MemberwiseClone, RequiredChecker)
        result.Where = WhereClone(result)
        If Not Action Is Nothing Then result.Action = CType(Action.Clone, RowAction)
        result.Column = Column
        Return result
    End Function


    Friend Overrides Sub Initiate()
        If Not Where Is Nothing Then CType(Where, ChecksCollection).Initiate()
    End Sub


    ''' <summary>
    ''' An InterruptedException is logged under this method's name and rethrown unchanged, so
    ''' callers still see the interruption.
    ''' </summary>
    Public Overrides Sub RunChecks(ByVal wait As Threading.AutoResetEvent)
        Try
            MyBase.RunChecks(wait)
            Initiate()
            MyBase.Evaluate()
        Catch ex As InterruptedException
            GlobalErr.logger.LogError(ex.Message, "RequiredChecker.RunChecks")
            Throw
        End Try
    End Sub


    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Return "Value is required"
        End Get
    End Property


    ''' <summary>
    ''' A value counts as present only when it is neither null nor an empty string.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        Return Not String.IsNullOrEmpty(Column.Item(row))
    End Function


    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "Required"
        End Get
    End Property

#End Region

#End Region

End Class
