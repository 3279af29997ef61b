' Compares a column's value, or its text length, against the rule's Value through a Condition. The
' compared column may be the rule's own column, another column of the same data source, or a
' column of another data source reached through a DataLink. _val_func chooses between value and
' length, and EvaluateRow chooses between same-source cell reads and linked-row lookups. Rules
' come from constructor arguments or from a Value or Length XML element, and GetNode writes them
' back. Initiate builds the Condition that Evaluate fills for each row.
Imports System.Xml.XPath
Imports System.Xml
Imports System.Xml.Serialization
Imports FlatFileLibrary.DataSources

<XmlRoot("Value")> _
Public Class ValueCompareChecker : Inherits CompareChecker

    ''' <summary>
    ''' myColumn is the column being measured; column is the rule's own column and goes to the base.
    ''' A checkFunction other than Value or Length leaves _val_func unset, and EvaluateSameFile then
    ''' logs and returns False.
    ''' </summary>
    Public Sub New(ByVal myColumn As DataColumn, ByVal column As DataColumn, ByVal parent As IDataRule, ByVal checkFunction As ValueCheckerType, _
                   ByVal operatorType As String, ByVal value As String, ByVal allowNullValues As Boolean)

        MyBase.New(column, parent)
        If Not myColumn Is Nothing Then
            _my_column = New ColumnOrName(myColumn, parent)
        Else
            Throw New ArgumentException("myColumn must be provided in the Value Checker initializer", "myColumn")
        End If
        _type = checkFunction
        Me.Value = value
        Me.OperatorString = operatorType
        ' The row evaluator is fixed once here: a different alias means each row must be mapped
        ' through a link before the value is read.
        If _my_column.Column.DataSource.SameAliasWith(Me.Column.DataSource) Then
            EvaluateRow = AddressOf EvaluateSameFile
        Else
            EvaluateRow = AddressOf Me.EvaluateOtherFile
        End If
        Select Case _type
            Case ValueCheckerType.Value
                _val_func = AddressOf TakeValue
            Case ValueCheckerType.Length
                _val_func = AddressOf TakeLength
        End Select
    End Sub

    Friend Sub New(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(column, parent)
        Dim node As XPathNavigator = definition.CreateNavigator
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Rule type=<" & node.LocalName & ">.", "Reading Schema")
        ' The element name decides the function: a Value element compares the cell itself, a
        ' Length element its length. Any other name is rejected.
        Select Case node.LocalName
            Case "Value"
                _type = ValueCheckerType.Value
                _val_func = AddressOf TakeValue
            Case "Length"
                _type = ValueCheckerType.Length
                _val_func = AddressOf TakeLength
            Case Else
                Throw New XmlException("Attribue name is wrong")
        End Select

        ' Index is optional and is only checked below, to accept an own column that has no name.
        ' CInt needs integer text here.
        If Not String.IsNullOrEmpty(node.GetAttribute("Index", "")) Then
            _my_column_index = CInt(node.GetAttribute("Index", ""))
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Index attribute value = " & _my_column_index.ToString, "Reading Schema")
        Else
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Index attribute is missing.", "Reading Schema")
        End If

        ' Without a Column name the rule falls back to its own column, as GetNode writes a
        ' top-level rule; an own column without a name must have an Index. An index of -1 counts
        ' as missing.
        _my_column = New ColumnOrName(node.GetAttribute("Column", ""), parent)

        If String.IsNullOrEmpty(_my_column.Name) Then
            _my_column = New ColumnOrName(Me.Column, parent)
            If _my_column_index = -1 AndAlso String.IsNullOrEmpty(_my_column.Name) Then
                Throw New XmlException("Either Index or Name attribute should be provided in Column node")
            End If
        End If

        ' A non-empty alias that differs from the alias of the parent column's data source selects
        ' linked-row evaluation.
        Dim fileAlias As String
        Try
            fileAlias = DataSources.DataSource.GetFileAlias(_my_column.Name)
            ' Only rules whose parent is not a ChecksCollection, or whose parent is in a Where
            ' clause, pick an evaluator here. Other rules keep EvaluateRow unset and fall back to
            ' EvaluateSameFile in Evaluate. A null Parent passes this test and, through the inner
            ' null check, gets EvaluateSameFile.
            If Not TypeOf Me.Parent Is ChecksCollection OrElse Me.Parent.InWhere Then
                If Not String.IsNullOrEmpty(fileAlias) AndAlso Not Me.Parent Is Nothing AndAlso fileAlias <> Me.Parent.Column.DataSource.AliasName Then
                    EvaluateRow = AddressOf EvaluateOtherFile
                Else
                    EvaluateRow = AddressOf EvaluateSameFile
                End If
            End If

            Me.Value = node.GetAttribute("Value", "")
            Me.OperatorString = node.GetAttribute("Condition", "")
            If String.IsNullOrEmpty(Me.OperatorString) Then
                Throw New XmlException("Condition attribute is missing in the value comparison rule")
            End If
        Catch ex As NullReferenceException
            Throw New XmlException("Required attribute not found", ex)
        End Try
    End Sub

    ''' <summary>
    ''' After the base work, this makes the data source load the compared column. If a column with
    ''' the same name, compared case-insensitively, is already registered, _my_column is rebound to
    ''' that registered instance, so reads go through it and not through a second object with the
    ''' same name.
    ''' </summary>
    Public Overrides Sub InitiateMyColumns()
        MyBase.InitiateMyColumns()
        If MyColumn.DataSource Is Nothing Then
            Throw New ColumnNameException("Column " & MyColumn.Name & " does not belong to any data source", MyColumn)
        End If
        ' A column without a data source has already been rejected above, so DataSource is set
        ' from here on.
        If Not MyColumn.DataSource.ColumnForLoadExists(MyColumn.Name) Then
            MyColumn.DataSource.AddColumnToLoad(MyColumn)
        Else
            For Each myDataColumn As DataColumn In MyColumn.DataSource.ColumnsToLoad
                If UCase(myDataColumn.Name) = UCase(MyColumn.Name) Then
                    _my_column = New ColumnOrName(myDataColumn, _my_column.Parent)
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Len of Nothing is 0, so an unmatched linked row yields "0", and "abc" yields "3".
    ''' </summary>
    Private Shared Function TakeLength(ByVal value As String) As String
        Return Len(value)
    End Function

    Private Shared Function TakeValue(ByVal value As String) As String
        Return value
    End Function
    ''' <summary>
    ''' Parent.Parent Is Nothing marks a top-level rule. Such a rule takes blank-value handling from
    ''' its own column, while nested rules use the Create overload without that flag.
    ''' </summary>
    Friend Overrides Sub Initiate()
        MyBase.Initiate()
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Initiating value rule: " & Me.DataRuleMessage, "Rule Details")
        If String.IsNullOrEmpty(MyColumn.Format) Then
            If Parent.Parent Is Nothing Then
                Me.Condition = ConditionCreator.Create(Me.EvaluatedValue, Me.OperatorString, Me.Column.AllowBlankValues)
            Else
                Me.Condition = ConditionCreator.Create(Me.EvaluatedValue, Me.OperatorString)
            End If
        Else
            Select Case ConditionTypeParser.GetOperatorType(Me.OperatorString, Me.Value)
                ' Pattern operators take the raw Value instead of EvaluatedValue and skip the date
                ' check.
                Case EnumOperator.RegularExpression, EnumOperator.IsLike
                    Me.Condition = ConditionCreator.Create(Me.Value, Me.OperatorString, Me.Column.AllowBlankValues)
                Case Else
                    ' When the column has a Format, a Value that reads as one or more dates in
                    ' that format gives a date comparison. Any other Value falls back to the
                    ' generic condition.
                    If DateCondition.IsListOfDates(Me.EvaluatedValue, MyColumn.Format) Then
                        Me.Condition = New DateCondition(Me.EvaluatedValue, MyColumn.Format, ConditionTypeParser.GetOperatorType(Me.OperatorString, Me.Value))
                    Else
                        Me.Condition = ConditionCreator.Create(Me.EvaluatedValue, Me.OperatorString, Me.Column.AllowBlankValues)
                    End If
                    ' DateCondition is built without the blank flag, so top-level rules set it
                    ' afterwards. For the generic condition this repeats the flag already passed
                    ' to Create.
                    If Parent.Parent Is Nothing Then
                        Me.Condition.AllowBlankValues = Me.Column.AllowBlankValues
                    End If
            End Select
        End If
        If Not Me.Where Is Nothing AndAlso Me.Where.Count > 0 Then
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Initiating rules <Where> clause", "Rule Details")
            CType(Me.Where, ChecksCollection).Initiate()
        End If
    End Sub
    ''' <summary>
    ''' Row evaluator in use: EvaluateSameFile or EvaluateOtherFile.
    ''' </summary>
    Private EvaluateRow As Func(Of Integer, Boolean)
    ''' <summary>
    ''' Filled through SetLink on the first linked evaluation and reused for every later row.
    ''' </summary>
    Private _link As DataLink
    ''' <summary>
    ''' -1 means the XML definition had no Index attribute. Only the XML constructor reads this
    ''' field.
    ''' </summary>
    Private _my_column_index As Integer = -1

    ''' <summary>
    ''' Rules whose constructor left EvaluateRow unset get same-source reads, fixed on the first
    ''' call.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        If EvaluateRow Is Nothing Then
            EvaluateRow = AddressOf EvaluateSameFile
        End If
        Return EvaluateRow(row)
    End Function

    Protected Function EvaluateSameFile(ByVal row As Integer) As Boolean
        If Not _my_column Is Nothing AndAlso Not _val_func Is Nothing Then
            Try
                ' Reads MyColumn's cell at the row, applies the value or length function, and lets
                ' the Condition decide.
                Condition.FirstValue = _val_func(MyColumn.Cell(row))
                Return Condition.Result
            Catch ex As System.ArgumentOutOfRangeException
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Column or row index is out of range.", "Error")
                Throw
            Catch ex As System.ArgumentException
                Return False
            Catch ex As IndexOutOfRangeException
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Column or row index is out of range.", "Error")
                Throw
            End Try
        Else
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Column was not initiated for the check or evaluation function is not set.", "Error")
            Return False
        End If
    End Function
    Protected Function EvaluateOtherFile(ByVal row As Integer) As Boolean
        If _link Is Nothing Then
            SetLink(Parent, _my_column.Column, _link)
        End If
        If Not _my_column Is Nothing Then
            Dim index As Integer
            Dim myValue As String
            Try
                ' Maps the row to the matching row of the other source. A negative result means no
                ' match, so the value becomes Nothing, which a Length rule sees as "0". Every
                ' error here is logged with its type and rethrown.
                index = _link.LookupRow(row)
                If index < 0 Then
                    myValue = Nothing
                Else
                    myValue = _my_column(index)
                End If
                Condition.FirstValue = _val_func(myValue)
            Catch ex As Exception
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, ex.GetType.ToString & ": " & ex.Message, "Error")
                Throw
            End Try
            Return Condition.Result
        Else
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Attribute _my_column reference is not set to an object.", "Error")
            Return False
        End If
    End Function

    Friend Overrides Function GetNode() As System.Xml.XmlNode
        Dim node As XmlElement
        Dim nodeType As String

        ' The element name follows _type, and an unknown type throws NotImplementedException.
        Select Case _type
            Case ValueCheckerType.Value
                nodeType = "Value"
            Case ValueCheckerType.Length
                nodeType = "Length"
            Case Else
                Throw New NotImplementedException
        End Select
        node = Document.CreateElement("", nodeType, "")
        ' The Column attribute is written for nested rules, and for top-level rules that check
        ' a column other than the rule's own.
        If Not String.IsNullOrEmpty(_my_column.Name) AndAlso (Not Parent.Parent Is Nothing OrElse _my_column.Name <> Me.Column.Name) Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Column", _my_column.Name)
        End If
        ' The operator is parsed together with Value and turned back into text, so the stored
        ' Condition is the parsed operator's text form rather than the string as entered.
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Condition", ConditionTypeParser.GetOperatorType(ConditionTypeParser.GetOperatorType(OperatorString, Value)))
        ' Null tests take no operand, so Value is written only for the other operators.
        Select Case ConditionTypeParser.GetOperatorType(OperatorString, Value)
            Case EnumOperator.IsNull, EnumOperator.IsNotNull

            Case Else
                CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Value", Me.Value)
        End Select

        AppendWhereXml(node.CreateNavigator)
        AppendActionXml(node.CreateNavigator)

        Return node
    End Function
    Public Overrides Sub SetIndexes()
        MyBase.SetIndexes()
        ' A cross-source comparison needs a data link between the two sources. Without one this
        ' fails here, before any row is evaluated.
        If Not MyColumn.DataSource.SameAliasWith(Me.Column.DataSource) AndAlso Not Column.DataSource.LinkExists(MyColumn.DataSource) Then
            Throw New DataLinkNotExistsException(Me.Column, MyColumn)
        End If
    End Sub
    Public ReadOnly Property InSameTable() As Boolean
        Get
            Return MyColumn.DataSource.SameAliasWith(Column.DataSource)
        End Get
    End Property
    Public Property MyColumn() As DataColumn
        Get
            If Not _my_column Is Nothing Then
                Return _my_column.Column
            End If
            _my_column = New ColumnOrName(DataSources.TableColumn.Create(Column.DataSource, _my_column.Name, -1))
            Return _my_column.Column
        End Get
        Set(ByVal value As DataColumn)
            ' The setter wraps the column without a parent.
            _my_column = New ColumnOrName(value)
        End Set
    End Property

    Private _type As ValueCheckerType
    Private _my_column As ColumnOrName
    Private _val_func As ValueRuleFunction

    Public ReadOnly Overrides Property Type() As DataRuleType
        Get
            Select Case _type
                Case ValueCheckerType.Value
                    Return DataRuleType.Value
                Case ValueCheckerType.Length
                    Return DataRuleType.Length
                Case Else
                    Return DataRuleType.None
            End Select
        End Get
    End Property

    Public ReadOnly Property FunctionType() As ValueCheckerType
        Get
            Return _type
        End Get

    End Property

    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Dim myText As String
            ' Inside a Where clause the text names the compared column: its short name for the
            ' same source, its full name otherwise. Top-level rules leave the name out. Example: a
            ' same-source Where rule on Age with ">" and "18" gives "Age > 18", while a top-level
            ' one gives " > 18", with a leading space.
            If InWhere Then
                If MyColumn.DataSource.SameAliasWith(Column.DataSource) Then
                    myText = MyColumn.Name
                Else
                    myText = MyColumn.FullName
                End If
            Else
                myText = ""
            End If
            If OperatorType = EnumOperator.IsNotSet Then
                ' Resolving the operator here also stores it in OperatorType, so later reads skip
                ' the parsing.
                OperatorType = ConditionTypeParser.GetOperatorType(OperatorString, Me.Value)
            End If
            Select Case _type
                Case ValueCheckerType.Value
                    Dim operator_ As String
                    Select Case OperatorType
                        Case EnumOperator.IsNull
                            operator_ = "IS NULL"
                        Case EnumOperator.IsNotNull
                            operator_ = "IS NOT NULL"
                        Case Else
                            operator_ = OperatorString
                    End Select
                    Dim text As String = ""
                    If Not String.IsNullOrEmpty(myText) Then
                        text = myText
                    End If
                    text = text & " " & operator_
                    If Not String.IsNullOrEmpty(Value) Then
                        text = text & " " & Value
                    End If
                    Return text
                Case ValueCheckerType.Length
                    ' A top-level Length rule has an empty name, so it reads "Length() > 18".
                    Return "Length(" & myText & ") " & OperatorString & " " & Value
                Case Else
                    Return "Wrong function type in value checker"
            End Select
        End Get
    End Property

    Public Overrides ReadOnly Property RuleName() As String
        Get
            ' Like Type, this maps from _type. An unknown value gives Nothing here and
            ' DataRuleType.None there.
            Select Case FunctionType
                Case ValueCheckerType.Value
                    Return "Value"
                Case ValueCheckerType.Length
                    Return "Length"
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property
End Class
