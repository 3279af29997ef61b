Imports System.Xml.XPath
Imports System.Threading
Imports FlatFileLibrary.DataSources

Public Interface IDataRule
    Sub Initiate()
    ReadOnly Property Type() As DataRuleType
    Sub RunChecks(ByVal wait As AutoResetEvent)
    ''' <summary>
    ''' Evaluates the rule for one row index.
    ''' </summary>
    Function Evaluate(ByVal row As Integer) As Boolean
    Property Column() As DataColumn
    Property Action() As IRowAction
    ''' <summary>
    ''' This property is only significant if the rule is used in a where condition
    ''' </summary>
    ReadOnly Property ErrorMessage() As String
    ''' <summary>
    ''' Specifies if the column is used in a where condition
    ''' </summary>
    Property InWhere() As Boolean
    ''' <summary>
    ''' ChecksCollection.Add sets this to the collection.
    ''' </summary>
    Property Parent() As IDataRule

    ReadOnly Property DataRuleMessage() As String

    ReadOnly Property HasWhere() As Boolean
    ''' <summary>
    ''' Condition that limits the rows the rule checks; Nothing checks every row.
    ''' </summary>
    Property Where() As AndChecksCollection
    ReadOnly Property RuleName() As String
    Sub Remove()
    Event Evaluated As EventHandler(Of EvaluatedEventArgs)
End Interface
