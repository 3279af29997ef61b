' A placeholder rule that carries only a column and a message. Its setters discard their values,
' and its Action, Parent and Where getters return Nothing. RunChecks, Remove and Initiate do
' nothing, so it takes no part in checking, and Evaluate throws if it is called. The same message
' serves as both DataRuleMessage and ErrorMessage.
Imports System.Threading

Public Class DummyDataRule
    Implements IDataRule

    Private _column As DataSources.DataColumn

    Private _msg As String

    Public Sub New(ByVal column As DataSources.DataColumn, ByVal msg As String)
        _column = column
        _msg = msg
    End Sub

    ''' <summary>
    ''' Flattens an exception chain into one message, one line per exception from outermost to
    ''' innermost, each indented three spaces more than the one before. For example, an outer error
    ''' with one inner error gives the outer message, a line break, then three spaces and the inner
    ''' message.
    ''' </summary>
    Public Sub New(ByVal column As DataSources.DataColumn, ByVal ex As Exception)
        _column = column
        Dim c As Integer = 0
        _msg = ""
        ' The loop body runs at least once before the Nothing test, so ex must not be Nothing on
        ' entry.
        Do
            If c > 0 Then _msg += vbCrLf
            _msg += New String(" "c, c * 3) & ex.Message
            ex = ex.InnerException
            c += 1
        Loop While Not ex Is Nothing
    End Sub

    Public Property Action() As IRowAction Implements IDataRule.Action
        Get
            Return Nothing
        End Get
        Set(ByVal value As IRowAction)

        End Set
    End Property

    Public Property Column() As DataSources.DataColumn Implements IDataRule.Column
        Get
            Return _column
        End Get
        Set(ByVal value As DataSources.DataColumn)

        End Set
    End Property

    Public ReadOnly Property DataRuleMessage() As String Implements IDataRule.DataRuleMessage
        Get
            Return _msg
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String Implements IDataRule.ErrorMessage
        Get
            Return _msg
        End Get
    End Property

    Public Function Evaluate(ByVal row As Integer) As Boolean Implements IDataRule.Evaluate
        Throw New NotImplementedException("Evaluate function must not be used in the instance of the DummyDataRule class.")
    End Function

    Public ReadOnly Property HasWhere() As Boolean Implements IDataRule.HasWhere
        Get
            Return False
        End Get
    End Property

    Public Property InWhere() As Boolean Implements IDataRule.InWhere
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    Public Property Parent() As IDataRule Implements IDataRule.Parent
        Get
            Return Nothing
        End Get
        Set(ByVal value As IDataRule)

        End Set
    End Property

    Public Sub Remove() Implements IDataRule.Remove

    End Sub

    Public ReadOnly Property RuleName() As String Implements IDataRule.RuleName
        Get
            Return "DummyDataRule"
        End Get
    End Property

    Public Sub RunChecks(ByVal wait As AutoResetEvent) Implements IDataRule.RunChecks

    End Sub

    ''' <summary>
    ''' Type is always Dummy, which lets code holding an IDataRule tell this placeholder apart from
    ''' real rules.
    ''' </summary>
    Public ReadOnly Property Type() As DataRuleType Implements IDataRule.Type
        Get
            Return DataRuleType.Dummy
        End Get
    End Property

    Public Property Where() As AndChecksCollection Implements IDataRule.Where
        Get
            Return Nothing
        End Get
        Set(ByVal value As AndChecksCollection)

        End Set
    End Property

    ''' <summary>
    ''' Declared to satisfy the interface; nothing in this class raises it.
    ''' </summary>
    Public Event Evaluated As EventHandler(Of EvaluatedEventArgs) Implements IDataRule.Evaluated

    Public Sub Initiate() Implements IDataRule.Initiate

    End Sub

End Class
