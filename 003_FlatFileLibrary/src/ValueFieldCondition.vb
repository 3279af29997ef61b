' Holds a condition on one field as an operator and a text value, and turns it into SQL for an
' OleDb command. ConditionText writes the fragment with ? placeholders. AddParameters adds one
' OleDbParameter per placeholder in the same order, and UpdateParameters later refreshes those
' values without rebuilding the command. A value may contain formulas: Initiate builds a
' FormulaCollection over the owner and the data source schema, and SecondValue returns the
' evaluated result. A value with no formulas is treated as static. GetNode writes the condition
' back as a ValueField element.
Imports System.Data.OleDb
Imports System.Xml
Imports System.Xml.XPath

Public Class ValueFieldCondition
    Inherits FieldCondition

    ''' <summary>
    ''' Raw value text: a literal or a formula, or for BETWEEN and IN a list split on the configured
    ''' delimiter.
    ''' </summary>
    Dim _value As String
    Dim _condition As EnumOperator
    Dim _formulas As FormulaCollection
    ''' <summary>
    ''' Becomes True when Initiate finds nothing to evaluate, so UpdateParameters leaves the
    ''' parameters as first added.
    ''' </summary>
    Dim _static As Boolean
    ''' <summary>
    ''' Kept so that UpdateParameters can change values in place; the second one is used only for
    ''' BETWEEN.
    ''' </summary>
    Dim _parameter As OleDbParameter
    Dim _parameter2 As OleDbParameter

    ''' <summary>
    ''' Creates new value condition for fields.
    ''' </summary>
    ''' <param name="fieldName">Database field name which will be used to form sql query.</param>
    ''' <param name="value">Value in this particular condition. Can be null if condition type is NULL or NOT NULL.</param>
    ''' <param name="condition">Condition of the field (=,<,>,BETWEEN and so on)</param>
    ''' <param name="type">Type of the field.</param>
    Public Sub New(ByVal fieldName As String, ByVal value As String, ByVal condition As EnumOperator, ByVal type As OleDbType)
        ' IS NULL and IS NOT NULL keep no value; every other operator stores the value as given.
        MyBase.New(fieldName, condition, type)
        Select Case condition
            Case EnumOperator.IsNull, EnumOperator.IsNotNull
                _value = Nothing
            Case Else
                SecondValue = value
        End Select
    End Sub
    Public Sub New(ByVal attribute As String, ByVal value As String, ByVal cond As EnumOperator, ByVal owner As QueryChecker)
        MyBase.New(owner)
        If Not Me.Owner.QueryTemplate Is Nothing Then
            ' When the owner has a query template, the template field is looked up in it by
            ' attribute.
            Template = Me.Owner.QueryTemplate(attribute)
        End If
        _value = value
        _condition = cond
    End Sub

    Private Sub New(ByVal definition As IXPathNavigable)
        MyBase.New(definition)
        Dim nav As XPathNavigator = definition.CreateNavigator
        Dim condition As String = nav.GetAttribute("Condition", "")
        SecondValue = nav.GetAttribute("Value", "")
        ' The operator is parsed from the Condition text together with the value; an empty
        ' Condition means equality.
        If Not String.IsNullOrEmpty(condition) Then
            Me._condition = ConditionTypeParser.GetOperatorType(condition, Me.Value)
        Else
            Me._condition = EnumOperator.IsEqual
        End If
        Select Case Me.Condition
            Case EnumOperator.IsNull, EnumOperator.IsNotNull
                _value = Nothing
            Case Else
                SecondValue = Me.Value
        End Select

    End Sub

    Private Sub New(ByVal template As TemplateField, ByVal owner As QueryChecker)
        MyBase.New(owner, template)
    End Sub

    Public Sub New(ByVal definition As IXPathNavigable, ByVal template As TemplateField, ByVal owner As QueryChecker)
        ' Owner and Template are set only after the XML constructor has run. The Parameter's Name
        ' is the template field's Attribute, so name and type come from the template field.
        Me.New(definition)
        Me.Owner = owner
        Me.Template = template
        Name = template.Name
        FieldType = template.Type
    End Sub

    Public Sub New(ByVal definition As IXPathNavigable, ByVal owner As QueryChecker)
        Me.New(definition)
        Me.Owner = owner
    End Sub

    Public Sub New(ByVal template As TemplateField, ByVal owner As QueryChecker, ByVal value As String)
        Me.New(template, owner)
        _value = value
        ' The operator comes from the template field's Condition text, parsed together with the
        ' value.
        _condition = ConditionTypeParser.GetOperatorType(template.Condition, value)
    End Sub

    ''' <summary>
    ''' Readable form, not the SQL. Say the delimiter is ';': a BETWEEN value 1;5 gives the name,
    ''' the operator text, then 1 AND 5, and an IN value A;B gives ('A','B') after the operator.
    ''' </summary>
    Overrides Function ToString() As String
        Dim s As String = Me.Name & " " & ConditionTypeParser.GetOperatorType(Me.Condition)
        Select Case Me.Condition
            Case EnumOperator.IsBetween
                Dim res() As String = Split(_value, My.Settings.ConditionArrayDelimiter)
                If Not res Is Nothing AndAlso res.GetUpperBound(0) = 1 Then
                    s &= " " & res(0) & " AND " & res(1)
                Else
                    s = "Error: IN operator must have to parameters."
                End If
            Case EnumOperator.IsIn
                s &= " ('" & Join(Split(_value, My.Settings.ConditionArrayDelimiter), "','") & "')"
            Case Else
                s &= " " & _value
        End Select
        Return s
    End Function

    ''' <summary>
    ''' IN and regular-expression values are written inline with single quotes doubled, so it's
    ''' becomes 'it''s', and they take no parameter. BETWEEN takes two ? and other operators take
    ''' one. The exception is an empty value with equality or inequality, which becomes IS NULL or
    ''' IS NOT NULL. NeedParameter and AddParameters follow the same cases.
    ''' </summary>
    Overrides ReadOnly Property ConditionText() As String
        Get
            Select Case Me.Condition
                Case EnumOperator.RegularExpression
                    Return " REGEXP_LIKE(" & Name & ", '" & Replace(_value, "'", "''") & "')"
                Case EnumOperator.IsNull
                    Return Name & " IS NULL"
                Case EnumOperator.IsNotNull
                    Return Name & " IS NOT NULL"
                Case EnumOperator.IsIn
                    Return Name & " IN ('" & Join(Split(Replace(_value, "'", "''"), My.Settings.ConditionArrayDelimiter), "','") & "')"
                Case EnumOperator.IsBetween
                    Return Name & " BETWEEN ? AND ? "
                Case Else
                    If Me.Condition = EnumOperator.IsEqual AndAlso String.IsNullOrEmpty(_value) Then
                        Return Name & " IS NULL"
                    ElseIf Me.Condition = EnumOperator.NotEquals AndAlso String.IsNullOrEmpty(_value) Then
                        Return Name & " IS NOT NULL"
                    Else
                        Return Name & " " & ConditionTypeParser.GetOperatorType(Me.Condition) & " ?"
                    End If

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Mirrors the attributes the XML constructor reads, and leaves Value out for the null tests.
    ''' </summary>
    Friend Overrides Function GetNode() As System.Xml.XmlNode
        Dim newElement As Xml.XmlElement = Me.Owner.Document.CreateElement("", "ValueField", "")
        Dim navElement As XPath.XPathNavigator = newElement.CreateNavigator
        navElement.CreateAttribute("", "Name", "", Name)
        navElement.CreateAttribute("", "Type", "", TypeToText)
        navElement.CreateAttribute("", "Condition", "", ConditionTypeParser.GetOperatorType(Me.Condition))
        Select Case Me.Condition
            Case EnumOperator.IsNull, EnumOperator.IsNotNull
            Case Else
                navElement.CreateAttribute("", "Value", "", _value)
        End Select
        Return newElement
    End Function


    ReadOnly Property Value() As String
        Get
            Return _value
        End Get
    End Property

    ''' <summary>
    ''' A static condition returns the stored text. Otherwise a non-empty value returns the formula
    ''' result once Initiate has built formulas, and an empty or Nothing value returns Nothing.
    ''' </summary>
    Friend Property SecondValue() As String
        Get
            If IsStatic Then
                Return _value
            ElseIf Not String.IsNullOrEmpty(_value) Then
                If Not _formulas Is Nothing Then
                    Return _formulas.Value
                End If
                Return _value
            End If
            Return Nothing
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

    ''' <summary>
    ''' Must run before UpdateParameters and needs Owner.Column.DataSource.Schema. A condition
    ''' becomes static when it needs no parameter, has no value, or its value yields no formulas.
    ''' </summary>
    Friend Overrides Sub Initiate()
        If Not Me.NeedParameter Then
            _formulas = Nothing
            _static = True
        Else
            If Me.Value Is Nothing Then
                _formulas = Nothing
            Else
                _formulas = New FormulaCollection(Me.Value)
                _formulas.AddEnvironment(Me.Owner)
                _formulas.AddEnvironment(New EvaluationFunctions(Me.Owner.Column.DataSource.Schema))
                _formulas.Initiate()
            End If

            If _formulas Is Nothing OrElse _formulas.Count = 0 Then _static = True
        End If
    End Sub

    ReadOnly Property IsStatic() As Boolean
        Get
            ' Before Initiate _static is False, so any condition that needs a parameter counts as
            ' dynamic.
            Return Not Me.NeedParameter OrElse _static
        End Get
    End Property

    Overrides Property Condition() As EnumOperator
        Get
            Return _condition
        End Get
        Set(ByVal value As EnumOperator)
            _condition = value
        End Set
    End Property

    Overrides ReadOnly Property FieldConditionType() As FieldConditionType
        Get
            Return FlatFileLibrary.FieldConditionType.Value
        End Get
    End Property

    Friend Overrides ReadOnly Property NeedParameter() As Boolean
        Get
            Select Case Me.Condition
                Case EnumOperator.IsIn, EnumOperator.RegularExpression, EnumOperator.IsNull, EnumOperator.IsNotNull
                    Return False
                Case Else
                    ' An empty value for equality or inequality is rendered as a null test without
                    ' a placeholder, so no parameter may be added for it.
                    If String.IsNullOrEmpty(_value) AndAlso (Me.Condition = EnumOperator.IsEqual OrElse Me.Condition = EnumOperator.NotEquals) Then Return False
                    Return True
            End Select
        End Get
    End Property

    ''' <summary>
    ''' OleDb parameters are positional, so this must be called in the same order in which the
    ''' ConditionText fragments were joined. BETWEEN needs exactly two parts: with delimiter ';',
    ''' the value 1;5 adds 1 and then 5, and any other count throws ArgumentException. Other
    ''' operators add the raw value, not the formula result.
    ''' </summary>
    Overrides Sub AddParameters(ByVal cmd As OleDbCommand)
        If Me.NeedParameter Then
            If Me.Condition = EnumOperator.IsBetween Then
                Dim res() As String = Split(_value, My.Settings.ConditionArrayDelimiter)
                If Not res Is Nothing AndAlso res.GetUpperBound(0) = 1 Then
                    _parameter = NewParameter(res(0))
                    _parameter2 = NewParameter(res(1))
                    cmd.Parameters.Add(_parameter)
                    cmd.Parameters.Add(_parameter2)
                Else
                    Throw New ArgumentException("IN operator must have at least two parameters.")
                End If
            Else
                _parameter = NewParameter(_value)
                cmd.Parameters.Add(_parameter)
            End If
        Else
            _parameter = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Does nothing for static conditions. Otherwise it writes the current SecondValue into the
    ''' parameters created by AddParameters, so AddParameters must have run first.
    ''' </summary>
    Friend Overrides Sub UpdateParameters()
        If Not Me.IsStatic Then
            If Me.NeedParameter Then
                If Me.Condition = EnumOperator.IsBetween Then
                    Dim res() As String = Split(SecondValue, My.Settings.ConditionArrayDelimiter)
                    If Not res Is Nothing AndAlso res.GetUpperBound(0) = 1 Then
                        _parameter.Value = res(0)
                        _parameter2.Value = res(1)
                    Else
                        Throw New ArgumentException("Between operator must have two parameters.")
                    End If
                Else
                    _parameter.Value = SecondValue
                End If
            End If
        End If
    End Sub

    Private Function NewParameter(ByVal value As String) As OleDbParameter
        Dim parameter As OleDbParameter = New OleDbParameter
        ' A Size of zero or less leaves the parameter's Size untouched.
        If Size > 0 Then parameter.Size = Size
        parameter.OleDbType = FieldType
        parameter.Value = value
        Return parameter
    End Function

End Class
