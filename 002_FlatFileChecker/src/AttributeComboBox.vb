' Fills a drop-down of attribute values from a database query and pairs it with an operator
' drop-down, so the user can build one filter condition. Initiate builds the OleDb command from
' the template definition and hands AddCondition to it as a callback. Each AddCondition call ties
' this box to a sibling box, so its list is reloaded whenever that sibling's selection changes. A
' box with no such link is filled at once by Requery. AttributeValue and AttributeOperator then
' report the chosen key and operator to callers.
Imports System.Data.OleDb

Public Class AttributeComboBox
    Inherits ComboBox
    Implements IAttributeControl

    Friend Sub New(ByVal attribute As String)
        MyBase.New()
        ' The name doubles as the control's Name, so AddCondition can find a sibling in
        ' Parent.Controls by attribute and ParentTextChanged can find the matching command
        ' parameter.
        _attribute_name = attribute
        Me.Name = attribute
    End Sub

    Private _sql As String
    Private _conn As FlatFileLibrary.Connection
    Private _cmd As OleDbCommand
    Public Sub Initiate(ByVal definition As FlatFileLibrary.TemplateControl, ByVal connection As FlatFileLibrary.Connection, ByVal parent As Panel)
        Me.Parent = parent
        If definition.HasSource Then
            _conn = connection
            _cmd = New OleDbCommand
            _cmd.Connection = _conn.InnerConnection

            ' Sql receives AddCondition as a callback, so any call it makes while building the
            ' text sets _dependant before the check below.
            Dim evt As FlatFileLibrary.ControlWhereConditionAdded = AddressOf AddCondition
            _cmd.CommandText = definition.Sql(evt)

            ' A dependent box stays empty until its parent box has a value, because its query
            ' needs that value as a parameter.
            If Not _dependant Then
                Requery()
            End If
        End If

    End Sub

    Private _attribute_name As String
    Private WithEvents _operator_combo As ComboBox
    Dim _operator As String

    Friend Property [Attribute]() As String Implements IAttributeControl.Attribute
        Get
            Return _attribute_name
        End Get
        Set(ByVal value As String)
            _attribute_name = value
        End Set
    End Property

    Friend ReadOnly Property Type() As AttributeControlTypes Implements IAttributeControl.Type
        Get
            Return AttributeControlTypes.ComboBox
        End Get
    End Property

    Public ReadOnly Property AttributeValue() As String Implements IAttributeControl.AttributeValue
        Get
            ' Requery puts a plain "" string first, so this test keeps the blank entry from being
            ' cast to DataSourceRow and reports it as no value.
            If (SelectedItem IsNot Nothing) AndAlso ((Not String.IsNullOrEmpty(SelectedItem.ToString))) Then
                Return CType(SelectedItem, DataSourceRow).Key
            Else
                Return Nothing
            End If
        End Get

    End Property

    Public Sub AddToForm(ByVal owner As Panel, ByVal comboEnabled As Boolean) Implements IAttributeControl.AddToForm
        _operator_combo = New ComboBox
        _operator_combo.Enabled = comboEnabled
        _operator_combo.DropDownStyle = ComboBoxStyle.DropDownList
        With _operator_combo
            .Items.Add("")
            .Items.Add("=")
            .Items.Add("!=")
            .Items.Add(">")
            .Items.Add("<")
            .Items.Add(">=")
            .Items.Add("<=")
            .Items.Add("IS NULL")
            .Items.Add("IS NOT NULL")
            .Width = 70
        End With
        ' Reads Location when called, so the box must be positioned first; the 70-pixel operator
        ' box sits 80 pixels to its left, leaving a 10-pixel gap. Only the operator box is added
        ' here; this control joins the panel through Initiate setting Parent.
        _operator_combo.Location = New Point(Me.Location.X - 80, Me.Location.Y)
        owner.Controls.Add(_operator_combo)

    End Sub

    Public ReadOnly Property AttributeOperator() As FlatFileLibrary.EnumOperator Implements IAttributeControl.AttributeOperator
        Get
            If _operator_combo IsNot Nothing Then
                Return FlatFileLibrary.ConditionTypeParser.GetOperatorType(_operator_combo.Text, Me.AttributeValue)
            Else
                Return FlatFileLibrary.EnumOperator.IsNotSet
            End If
        End Get
    End Property

    Public ReadOnly Property ConditionVisible() As Boolean Implements IAttributeControl.ConditionVisible
        Get
            Return Not _operator_combo Is Nothing
        End Get
    End Property

    Public Property ConditionText() As String Implements IAttributeControl.ConditionText
        Get
            ' Empty until AddToForm has run and an operator is picked.
            Dim txt As String = If(_operator_combo Is Nothing, "", _operator_combo.Text)
            Return txt
        End Get
        Set(ByVal value As String)
            _operator_combo.SelectedItem = value
        End Set
    End Property

    Private Sub _operator_combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _operator_combo.SelectedIndexChanged
        Dim selecteditem As String = _operator_combo.SelectedItem.ToString
        ' These operators take no operand, so the value box is disabled while one of them is
        ' chosen.
        If selecteditem = "IS NULL" OrElse selecteditem = "IS NOT NULL" Then
            Me.Enabled = False
        Else
            Me.Enabled = True
        End If
    End Sub

    Private _dependant As Boolean = False
    ''' <summary>
    ''' The sibling named attribute must already be in the same parent and be an AttributeComboBox.
    ''' OleDb matches parameters by position, so AddCondition calls must follow the order of the
    ''' placeholders in the SQL.
    ''' </summary>
    Public Sub AddCondition(ByVal attribute As String)

        Dim parent As AttributeComboBox = DirectCast(Me.Parent.Controls(attribute), AttributeComboBox)
        AddHandler parent.SelectedValueChanged, AddressOf ParentTextChanged
        _dependant = True
        ' The parameter is named after the sibling, which lets ParentTextChanged set its value
        ' through combo.Name before each requery.
        Dim param As OleDbParameter = New OleDbParameter(attribute, parent.Type)
        _cmd.Parameters.Add(param)
    End Sub

    Public ReadOnly Property Command() As OleDbCommand
        Get
            Return _cmd
        End Get
    End Property

    ''' <summary>
    ''' Clears the list first, so a failed query leaves the box empty rather than showing rows from
    ''' an earlier parent value.
    ''' </summary>
    Public Sub Requery()
        Me.Text = Nothing
        Me.Items.Clear()

        Try
            _conn.Open()
            Dim reader As OleDbDataReader = _cmd.ExecuteReader
            Me.Items.Add("")
            While reader.Read
                ' Column 0 becomes the key returned by AttributeValue, and column 1, trimmed,
                ' becomes the display text. Both columns must read as strings.
                Me.Items.Add(New DataSourceRow(reader.GetString(0), Trim(reader.GetString(1))))
            End While
            reader.Close()
        Finally
            _conn.Close()
        End Try
    End Sub

    Public Property Sql() As String
        Get
            Return _sql
        End Get
        Set(ByVal value As String)
            _sql = value
        End Set
    End Property

    Public Sub ParentTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim combo As AttributeComboBox = CType(sender, AttributeComboBox)
        ' When the parent is set back to blank, this box is emptied instead of being queried with
        ' no parameter value.
        If combo.AttributeValue IsNot Nothing Then

            _cmd.Parameters(combo.Name).Value = combo.AttributeValue
            Try
                Requery()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Else
            Me.Items.Clear()
            Me.Text = Nothing
        End If
    End Sub
End Class
