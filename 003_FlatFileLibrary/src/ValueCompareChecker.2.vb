Imports System.Xml
Imports System.Xml.XPath
Imports System.Reflection

''' <summary>
''' Examines value against 'value' for condition set by <see cref="DataRuleSchema.Condition"/> 
''' </summary>
''' <remarks>
''' <seealso cref="T:ValueFunction"/> Value Type for <seealso cref="F:DataRuleSchema.Function"/> Attribute
''' </remarks>
<Xml.Serialization.XmlRoot("Value")> Partial Public Class ValueCompareChecker
    Inherits CompareChecker

    ''' <summary>
    ''' Bubbles up <see cref="ValueCheckerType.Value" /> else <see cref="ValueCheckerType.Length" />
    ''' Initiates private properties:
    ''' <list> <see cref= "F:CheckFunction" />, <see cref= "F:MyTable" /> </list>
    ''' </summary>
    ''' <param name="myColumn">Column to be compared with <paramref name="column"/></param>
    ''' <param name="column">Column which values are compared with <see cref="MyColumn"/> column value</param>
    ''' <param name="checkFunction">value and length validation function</param>
    ''' <param name="parent">Rule parent</param>
    Public Sub New(ByVal myColumn As DataColumn, ByVal column As DataColumn, ByVal parent As IDataRule, _
        ByVal checkFunction As ValueCheckerType, ByVal operatorType As String, ByVal value As String, ByVal allowNullValues As Boolean)
        ' Call Base constructor
        MyBase.New(column, parent)
        If Not (myColumn Is Nothing) Then
            Me._my_column = New ColumnOrName(myColumn, parent)
        Else
            Me._my_column = New ColumnOrName(Me.Column, parent)
        End If
        Me._type = checkFunction
        Me.Value = value
        Me.OperatorString = operatorType

        ' A MyColumn on the same data source is read at the same row index. A column from
        ' another source is reached through a link lookup in EvaluateOtherFile.
        If Me._my_column.Column.DataSource = Me.Column.DataSource Then
            ' set evaluation procedure for the same file
            Me.EvaluateRow = AddressOf Me.EvaluateSameFile
        Else
            ' set evaluation procedure for the different file
            Me.EvaluateRow = AddressOf Me.EvaluateOtherFile
        End If

        ' Any other checkFunction leaves _val_func as Nothing. EvaluateSameFile then logs an
        ' error and returns False for each row.
        Select Case Me._type
            Case ValueCheckerType.Value
                Me._val_func = AddressOf ValueCompareChecker.TakeValue
            Case ValueCheckerType.Length
                Me._val_func = AddressOf ValueCompareChecker.TakeLength
        End Select
    End Sub

#Region " --- New from schema ---"
    ''' <summary>
    ''' Parse xml node structure to store values
    ''' </summary>
    ''' <param name="definition"></param>
    ''' <param name="parent">Validation Field connected with this rule</param>
    ''' <remarks>Throws Exception when XML element does not contain required attribute definitions</remarks>
    Friend Sub New(ByVal definition As System.Xml.XPath.IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(column, parent)
        Dim _other_file_column_name As String
        With definition.CreateNavigator
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Rule type=<" & .LocalName & ">.", "Reading Schema")

            ' The element's local name sets the rule kind, and GetNode writes the same name
            ' back. Any other element is rejected.
            Select Case .LocalName
                Case "Value"
                    Me._type = ValueCheckerType.Value
                    Me._val_func = AddressOf ValueCompareChecker.TakeValue
                Case "Length"
                    Me._type = ValueCheckerType.Length
                    Me._val_func = AddressOf ValueCompareChecker.TakeLength
                Case Else
                    Throw New XmlException("Attribue name is wrong")
            End Select

            ' read index
            If Not String.IsNullOrEmpty(.GetAttribute("Index", "")) Then
                ' CType throws if Index is not integer text. The -1 check below treats -1 as
                ' "no index given".
                Me._my_column_index = CType(.GetAttribute("Index", ""), Integer)
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Index attribute value = " & Me._my_column_index.ToString, "Reading Schema")
            Else
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Index attribute is missing.", "Reading Schema")
            End If

            ' Create column from the validation schema file. If column name is not provided then
            ' this column will be replaced by the column that has index for the same evaluation.
            Me._my_column = New ColumnOrName(.GetAttribute("Column", ""), parent)
            ' With no Column attribute the rule compares against its own Column, and then an
            ' Index must be present.
            If String.IsNullOrEmpty(Me._my_column.Name) Then
                Me._my_column = New ColumnOrName(Me.Column, parent)
                If Me._my_column_index = -1 Then
                    Throw New XmlException("Either Index or Name attribute should be provided in Column node")
                End If
            End If

            Try
                ' The alias is taken from the column name. When it differs from the parent's
                ' data source alias, the rule reads values from another file.
                _other_file_column_name = DataTable.GetFileAlias(Me._my_column.Name)

                ' Inside a ChecksCollection that is not a Where clause, no delegate is chosen
                ' here. Evaluate then falls back to EvaluateSameFile on its first call.
                If Not (TypeOf Me.Parent Is ChecksCollection) OrElse Me.Parent.InWhere Then
                    If Not String.IsNullOrEmpty(_other_file_column_name) AndAlso Not (Me.Parent Is Nothing) AndAlso _other_file_column_name <> Me.Parent.Column.DataSource.AliasName Then
                        ' set evaluation procedure for the different file
                        Me.EvaluateRow = AddressOf Me.EvaluateOtherFile
                    Else
                        ' set evaluation procedure for the same file
                        Me.EvaluateRow = AddressOf Me.EvaluateSameFile
                    End If
                End If

                Me.Value = .GetAttribute("Value", "")
                Me.OperatorString = .GetAttribute("Condition", "")
                If String.IsNullOrEmpty(Me.OperatorString) Then
                    Throw New XmlException("Condition attribute is missing in the value comparison rule")
                End If

            Catch obj_err As System.NullReferenceException
                Throw New XmlException("Required attribute not found", obj_err)

            End Try
        End With

    End Sub
#End Region

    ''' <summary>
    ''' Sets <see cref= "P:MyColumn" /> nd <see cref= "P:Column" />
    ''' </summary>
    ''' <remarks> Requires overrides
    ''' Marks as loaded if the column not loaded
    ''' Replaces columns with the same columns of another table
    ''' </remarks>
    Public Overrides Sub InitiateMyColumns()
        MyBase.InitiateMyColumns()

        ' MyColumn must belong to a data source before it can be registered for loading.
        If MyColumn.DataSource Is Nothing Then
            Throw New ColumnNameException("Column " & Me.MyColumn.Name & " does not belong to any data source", Me.MyColumn)
        End If
        ' Parse column
        ' Check if column was loaded > mark it to load
        If Not Me.MyColumn.DataSource.ColumnForLoadExists(Me.MyColumn.Name) Then
            Me.MyColumn.DataSource.AddColumnToLoad(Me.MyColumn)
        Else
            For Each loaded_column As DataColumn In Me.MyColumn.DataSource.ColumnsToLoad
                If loaded_column = Me.MyColumn Then
                    Me._my_column = New ColumnOrName(loaded_column, Me._my_column.Parent)
                    Exit For
                End If
            Next
        End If

    End Sub

#Region " --- Init value functions"

    Private Shared Function TakeLength(ByVal value As String) As String
        ' VB Len gives 0 for Nothing, and the Integer is returned as text. For example, "abc"
        ' gives "3", and a missing linked value gives "0".
        Return Len(value)
    End Function
    Private Shared Function TakeValue(ByVal value As String) As String
        Return value
    End Function

#End Region

#Region " --- Create rule object ---"
    Friend Overrides Sub Initiate()
        MyBase.Initiate()
        Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Initiating value rule: " & Me.DataRuleMessage, "Rule Details")
        ' With no column format, a plain condition is built. Blank-value handling from the
        ' column is passed only for top-level rules, where Parent.Parent is Nothing.
        If String.IsNullOrEmpty(MyColumn.Format) Then
            If Me.Parent.Parent Is Nothing Then
                Me.Condition = FlatFileLibrary.Condition.Create(Me.EvaluatedValue, Me.OperatorString, Me.Column.AllowBlankValues)
            Else
                Me.Condition = FlatFileLibrary.Condition.Create(Me.EvaluatedValue, Me.OperatorString)
            End If
        Else
            Dim _operator As EnumOperator = FlatFileLibrary.Condition.GetOperatorType(Me.OperatorString, Me.Value)
            Dim _test_pattern As Boolean = (_operator = EnumOperator.RegularExpression OrElse _
                _operator = EnumOperator.IsLike)

            ' Regex and Like patterns are tested against the raw Value and not against the
            ' evaluated value, so the pattern text is not changed.
            If _test_pattern Then
                Me.Condition = FlatFileLibrary.Condition.Create(Me.Value, Me.OperatorString, Me.Column.AllowBlankValues)
            Else
                ' A date condition is used when the benchmark is a list of dates or a single
                ' date in the column format. The single date is parsed exactly, in the
                ' invariant culture and taken as UTC. Any other benchmark falls back to a
                ' generic condition.
                If DateCondition.ArrayOfDates(Me.EvaluatedValue, MyColumn.Format) Then
                    Me.Condition = New DateCondition(Me.EvaluatedValue, MyColumn.Format, FlatFileLibrary.Condition.GetOperatorType(Me.OperatorString, Me.Value))
                Else
                    Dim result As Date
                    If DateTime.TryParseExact(Me.EvaluatedValue, MyColumn.Format, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeUniversal, result) Then
                        Me.Condition = New DateCondition(Me.EvaluatedValue, MyColumn.Format, FlatFileLibrary.Condition.GetOperatorType(Me.OperatorString, Me.Value))
                    Else
                        Me.Condition = FlatFileLibrary.Condition.Create(Me.EvaluatedValue, Me.OperatorString, Me.Column.AllowBlankValues)
                    End If
                End If

                ' Nested rules keep the condition's own blank-value default. Only top-level
                ' rules take it from the column.
                If Me.Parent.Parent Is Nothing Then Me.Condition.AllowBlankValues = Me.Column.AllowBlankValues
            End If
        End If

        If Not (Me.Where Is Nothing) AndAlso Me.Where.Count > 0 Then
            ' Parse columns that are included into this rule
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, "Initiating rules <Where> clause", "Rule Details")
            Dim col As ChecksCollection = Me.Where
            col.Initiate()
        End If
    End Sub
#End Region

#Region " --- Analysis ---"

    ''' <summary>
    ''' Lookups <see cref="P:DataColumn" />, <see cref="P:Value" />, <see cref="Condition" />.
    ''' Value from <see cref="P:DataColumn"/> that is transditionaly modified by <see cref="_val_func"/>
    ''' is compared with InitialValue from <paramref name="benchmarkValue"/> for the condition nominated by <see cref="OperatorString"/> string
    ''' -1 used as the InitialValue if the <see cref="Value"/> is not provided in the schema rule
    ''' </summary>
    ''' <param name="wait"></param>
    ''' <remarks>If it is a record with 1 for <paramref name="row"/> then compare with the Initial file
    ''' Otherwise it is a record with row for <paramref name="row"/></remarks>
    Public Overrides Sub RunChecks(ByVal wait As System.Threading.AutoResetEvent)
        MyBase.RunChecks(wait)
        ' An interrupted run is logged and stops quietly. Any other exception goes to the
        ' caller.
        Try
            Evaluate()
        Catch _err As InterruptedException
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to run validation of the rule in column " & Me.Column.FullName, "Error")
        End Try
    End Sub

    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        ' A delegate not chosen at construction defaults to the same-file comparison on first
        ' use, and that choice is then kept.
        If Me.EvaluateRow Is Nothing Then
            ' set evaluation procedure for the same file
            Me.EvaluateRow = AddressOf Me.EvaluateSameFile
        End If
        Return Me.EvaluateRow(row)
    End Function

    Protected Function EvaluateSameFile(ByVal row As Integer) As Boolean
        ' Both the column and the value function must be set. Otherwise the row is logged and
        ' fails.
        If (Not (Me._my_column Is Nothing)) AndAlso (Not (Me._val_func Is Nothing)) Then
            Try
                Me.Condition.FirstValue = Me._val_func(Me.MyColumn(row))
                Return Me.Condition.Result

            Catch obj_err As ArgumentOutOfRangeException
                GlobalErr.logger.LogError("Column or row index is out of range", "ValueChecker.EvaluateSameFile", row.ToString)
                ' we should never return the False value when exception was rise
                ' improper index can lead to the false positives when the exception handling sets the validation result to false
                Throw

            Catch obj_err As ArgumentException
                ' Other argument errors, typically from the condition, count as a failed row
                ' and not as a stopped run.
                Return False

            Catch obj_err As IndexOutOfRangeException
                GlobalErr.logger.LogError("Column or row index is out of range", "ValueChecker.EvaluateSameFile", row.ToString)
                Throw

            Catch obj_err As Exception
                Throw
            End Try
        Else
            GlobalErr.logger.LogError("Column was not initiated for the check or evaluation function is not set", "EvaluateSameFile")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Gets linked table Me.MyColumn value and compare it with local value
    ''' </summary>
    ''' <param name="row">Row number to be compared</param>
    ''' <remarks>Need to set the condition by the <see cref="Value"/> property value 
    ''' Should be use this evaluation mode only with Friend LinkedRow functions</remarks>
    Protected Function EvaluateOtherFile(ByVal row As Integer) As Boolean
        ' The link is built once, on the first row, and reused for all later rows.
        If Me._link Is Nothing Then
            SetLink(Me.Parent, Me._my_column.Column, Me._link)
        End If
        If (Not (Me._my_column Is Nothing)) Then
            Dim link_row As Integer
            Dim foreign_value As String
            Try
                link_row = Me._link.LookupRow(row)
                ' A negative linked row means no matching record. The value function then gets
                ' Nothing, so Length compares "0" and Value compares Nothing.
                If link_row < 0 Then
                    foreign_value = Nothing
                Else
                    foreign_value = Me._my_column(link_row)
                End If

                Me.Condition.FirstValue = Me._val_func(foreign_value)
            Catch obj_err As Exception
                ' Every lookup or conversion error is logged with the linked file name and
                ' rethrown, so the run stops instead of the row being marked failed.
                GlobalErr.logger.LogError(obj_err.Message, obj_err.Source, "Link.Name=" & Me._link.FileName)
                ' exception should be thrown in the <see cref="Me.LinkedFileReader"/> and processed there when needed
                ' it differs from the templates, validation schema and files that are fed by the user
                ' linked files are generally software or batch process output
                ' would be better to stop evaluation totally 
                ' we should not call evaluation of the rules that are assume existence of the linked files
                ' when the linked file has some problems
                Throw

            End Try
            Return Me.Condition.Result
        Else
            GlobalErr.logger.LogError("Column _column Is Nothing", "ValueChecker.EvaluateOtherFile")
            Return False
        End If
    End Function

#End Region

#Region " --- Xml schema ---"

    Friend Overrides Function GetNode() As System.Xml.XmlNode
        Dim _value As String
        Dim xml_value_el As XmlElement

        ' The element name matches the local names the XML constructor accepts.
        Select Case Me._type
            Case ValueCheckerType.Value
                _value = "Value"
            Case ValueCheckerType.Length
                _value = "Length"
            Case Else
                ' this case can not be used
                Throw New NotImplementedException
        End Select

        xml_value_el = Me.Document.CreateElement("", _value, "")

        ' _my_column_name Is set by the column constructor
        ' with parameterless constructor Invalid name can be kept
        If (Not String.IsNullOrEmpty(Me._my_column.Name)) AndAlso Not (Me.Parent.Parent Is Nothing) Then
            CustomGeneralFunctions.XmlNodeAppendAttribute( _
                xml_value_el, "Column", Me._my_column.Name)
        End If

        ' Add condition node
        CustomGeneralFunctions.XmlNodeAppendAttribute( _
            xml_value_el, "Condition", FlatFileLibrary.Condition.GetOperatorType(FlatFileLibrary.Condition.GetOperatorType(Me.OperatorString, Me.Value)))

        ' Add Value node

        Select Case FlatFileLibrary.Condition.GetOperatorType(Me.OperatorString, Me.Value)
            ' IsNull and IsNotNull take no benchmark, so no Value attribute is written for
            ' them.
            Case EnumOperator.IsNull
                ' do nothing
            Case EnumOperator.IsNotNull
                ' do nothing
            Case Else
                CustomGeneralFunctions.XmlNodeAppendAttribute( _
                    xml_value_el, "Value", Me.Value)
        End Select

        Me.AppendWhereXml(xml_value_el.CreateNavigator)
        Me.AppendActionXml(xml_value_el.CreateNavigator)
        Return xml_value_el
    End Function
#End Region

    Public Overrides Function SetIndexes() As Boolean
        ' It is a good place to set index

        Return MyBase.SetIndexes()
    End Function

    Public Overrides Function Clone() As Object
        ' MemberwiseClone shares references, so Condition and Where are rebuilt and the clone
        ' does not change the original's state.
        Dim _clone As ValueCompareChecker = DirectCast(Me.MemberwiseClone(), ValueCompareChecker)
        Dim allow_blank_values As Boolean
        If Me.Condition Is Nothing Then
            allow_blank_values = False
        Else
            ' Blank-value handling is copied from the current condition. It is False when the
            ' rule has not been initiated yet.
            allow_blank_values = Me.Condition.AllowBlankValues
        End If
        ' The clone's condition is built from the raw Value, not from EvaluatedValue.
        _clone.Condition = FlatFileLibrary.Condition.Create(Me.Value, Me.OperatorString, allow_blank_values)
        _clone.Where = Me.WhereClone(_clone)
        Return _clone
    End Function

    ''' <summary>
    ''' Indicates that object is in same table as column
    ''' </summary>
    Public ReadOnly Property InSameTable() As Boolean
        Get
            Return Me.MyColumn.DataSource = Me.Column.DataSource
        End Get
    End Property

    ''' <summary>
    ''' Gets or Sets Column (can be nothing) and name of column where value is taken from
    ''' Know Set methods reason
    ''' </summary>
    Public Property MyColumn() As DataColumn
        Get
            If Me._my_column Is Nothing Then
                Me._my_column = New ColumnOrName(TableColumn.Create(Me.Column.DataSource, Me.Column.Name, -1))
            End If
            ' If the column was not initiated then it is BadColumn with 
            ' ColumnName set to the Me._my_column_name property
            Return Me._my_column.Column
        End Get
        Set(ByVal value As DataColumn)
            ' The setter wraps the column without a parent.
            Me._my_column = New ColumnOrName(value)
        End Set
    End Property

#Region " --- Class Properties ---"


    Public Overrides ReadOnly Property Type() As FlatFileLibrary.DataRuleType
        Get
            Select Case Me._type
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
            Return Me._type
        End Get
    End Property

    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Dim column_name As String
            If InWhere Then
                ' The column name is shown only inside a Where clause. It is the short name
                ' for the same data source and the full name otherwise.
                If Me.MyColumn.DataSource = Me.Column.DataSource Then
                    column_name = Me.MyColumn.Name
                Else
                    column_name = Me.MyColumn.FullName
                End If
            Else
                column_name = ""
            End If
            ' Reading the message also stores the resolved operator in OperatorType when it
            ' was not set yet.
            If Me.OperatorType = EnumOperator.IsNotSet Then
                Me.OperatorType = FlatFileLibrary.Condition.GetOperatorType(Me.OperatorString, Me.Value)
            End If
            Select Case Me._type
                Case ValueCheckerType.Value
                    Dim operator_text As String
                    Select Case Me.OperatorType
                        Case EnumOperator.IsNull
                            operator_text = "IS NULL"
                        Case EnumOperator.IsNotNull
                            operator_text = "IS NOT NULL"
                        Case Else
                            operator_text = Me.OperatorString
                    End Select
                    Dim message As String = ""
                    If Not String.IsNullOrEmpty(column_name) Then
                        message = column_name
                    End If
                    message = message & " " & operator_text
                    ' Value is added only when it is not empty. For example, a Where rule on
                    ' Age with ">" and "18" gives "Age > 18", and a top-level IsNull rule
                    ' gives " IS NULL" with a leading space.
                    If Not String.IsNullOrEmpty(Me.Value) Then
                        message = message & " " & Me.Value
                    End If
                    Return message
                Case ValueCheckerType.Length
                    ' For example, a Where rule on Code with "=" and "5" gives "Length(Code) =
                    ' 5". A top-level rule gives "Length() = 5".
                    Return "Length(" & column_name & ") " & Me.OperatorString & " " & Me.Value
                Case Else
                    Return "Wrong function type in value checker"
            End Select
        End Get
    End Property

    Public Overrides ReadOnly Property RuleName() As String
        Get
            Select Case Me.FunctionType
                Case ValueCheckerType.Value
                    Return "Value"
                Case ValueCheckerType.Length
                    Return "Length"
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property
#End Region

End Class
