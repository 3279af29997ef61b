''' <summary>
''' Turns a DateTimePicker into a filter input that can hold "no date", which the base control
''' cannot show. The empty state lives in _isNull and appears as a blank custom format. Text and
''' AttributeValue report it as Nothing and otherwise give the date as yyyy-MM-dd. Delete, Backspace
''' and assigning Date.MinValue clear the date, while the arrow keys and closing the drop-down from
''' the keyboard restore it. AddToForm places the control on a panel with an operator drop-down to
''' its left.
''' </summary>
Public Class AttributeDateTimePicker
    Inherits DateTimePicker
    Implements IAttributeControl

    Friend Sub New(ByVal attribute As String)
        MyBase.New()
        _attribute_name = attribute
        Me.Name = attribute
        ' Lets the user reach the earliest date the native picker supports, not just the default
        ' lower bound.
        Me.MinDate = DateTimePicker.MinimumDateTime
    End Sub
    Private _attribute_name As String
    Dim oldFormat As System.Windows.Forms.DateTimePickerFormat = Windows.Forms.DateTimePickerFormat.Short
    Dim oldCustomFormat As String = Nothing
    Dim _isNull As Boolean
    ''' <summary>
    ''' Tracks the last date set through Value or restored by IsNull. It is Date.MinValue whenever
    ''' the control is empty.
    ''' </summary>
    Dim _value As System.DateTime = DateAndTime.Now()

    Friend Property [Attribute]() As String Implements IAttributeControl.Attribute
        Get
            Return _attribute_name
        End Get
        Set(ByVal value As String)
            _attribute_name = value
        End Set
    End Property


    Public Overrides Property Text() As String
        Get
            If _isNull Then
                Return Nothing
            Else
                Return MyBase.Value.ToString("yyyy-MM-dd")
            End If
        End Get
        Set(ByVal Value As String)
            If String.IsNullOrEmpty(Value) Then
                Me.IsNull = True
            Else
                ' Only exact yyyy-MM-dd text in the invariant culture is accepted; anything else
                ' makes ParseExact throw FormatException. Empty or Nothing text clears the date
                ' instead.
                Me.Value = Date.ParseExact(Value, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            End If
        End Set
    End Property

    Public Shadows Property Value() As System.DateTime
        Get
            Return _value
        End Get
        Set(ByVal Value As System.DateTime)
            ' Date.MinValue or lower means "no date", so that setting Value = Date.MinValue (as
            ' OnKeyUp does) clears the control instead of showing a real date.
            If Value <= Date.MinValue Then
                Me.IsNull = True
            Else
                _isNull = False
                _value = Value
                MyBase.Value = _value
            End If
        End Set
    End Property

    Private Property IsNull() As Boolean
        Get
            Return _isNull
        End Get
        Set(ByVal Value As Boolean)
            _isNull = Value
            If _isNull Then
                ' A custom format of a single space makes the native control draw an empty box
                ' while keeping its internal value.
                Format = System.Windows.Forms.DateTimePickerFormat.Custom
                CustomFormat = " "
                _value = Date.MinValue
            Else
                Format = System.Windows.Forms.DateTimePickerFormat.Custom
                ' The display uses dd/MM/yyyy, while Text and AttributeValue give yyyy-MM-dd;
                ' _value is reloaded from the base so it matches what is shown.
                CustomFormat = "dd/MM/yyyy"
                _value = MyBase.Value
            End If
        End Set
    End Property

    Dim mdtpFormat As DateTimePickerFormat = DateTimePickerFormat.Long

    ''' <summary>
    ''' Shadowed so the chosen format is kept in mdtpFormat as well as pushed to the base control.
    ''' </summary>
    Public Shadows Property Format() As DateTimePickerFormat
        Get
            Return mdtpFormat
        End Get
        Set(ByVal Value As DateTimePickerFormat)
            mdtpFormat = Value
            MyBase.Format = mdtpFormat
        End Set
    End Property

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Delete and Backspace clear the date, and any arrow key brings the date back so it can be
        ' stepped.
        If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then
            Me.IsNull = True
        ElseIf e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Left _
            OrElse e.KeyCode = Keys.Right OrElse e.KeyCode = Keys.Up Then
            Me.IsNull = False
        End If
    End Sub
    Protected Overrides Sub OnCloseUp(ByVal e As EventArgs)
        ' Only a keyboard close (no mouse button held) restores a date here.
        If Control.MouseButtons = Windows.Forms.MouseButtons.None Then
            If Me.IsNull Then
                Me.IsNull = False
            End If
        End If
        MyBase.OnCloseUp(e)
    End Sub
    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        If e.KeyCode = Keys.Delete Then
            Me.Value = Date.MinValue
        End If
    End Sub

    Protected Overrides Sub OnCreateControl()
        ' When the native window is created, the empty state is applied again through Text, so a
        ' picker cleared before display does not show a date.
        If Me.IsNull Then
            Me.Text = Nothing
        End If
        MyBase.OnCreateControl()
    End Sub

    Friend ReadOnly Property Type() As AttributeControlTypes Implements IAttributeControl.Type
        Get
            Return AttributeControlTypes.DateTimePicker
        End Get
    End Property

    Public ReadOnly Property AttributeValue() As String Implements IAttributeControl.AttributeValue
        Get
            If Me.IsNull Then
                Return Nothing
            Else
                ' Reads the base value, so a date picked in the UI is reported even though _value
                ' is only refreshed by the Value setter and IsNull.
                Return MyBase.Value.ToString("yyyy-MM-dd")
            End If
        End Get
    End Property

    Public Sub AddToForm(ByVal owner As Panel, ByVal comboEnabled As Boolean) Implements IAttributeControl.AddToForm
        _operator_combo = New ComboBox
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
        End With
        _operator_combo.Width = 70
        _operator_combo.Enabled = comboEnabled
        ' The operator box is placed 80 pixels left of this control at its current Location, and
        ' both are added to the owner panel.
        _operator_combo.Location = New Point(Me.Location.X - 80, Me.Location.Y)
        owner.Controls.Add(_operator_combo)
        owner.Controls.Add(Me)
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
    Private WithEvents _operator_combo As ComboBox
    Dim _operator As String

    Private Sub _operator_combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _operator_combo.SelectedIndexChanged
        Dim selecteditem As String = _operator_combo.SelectedItem.ToString
        ' Null checks need no date, so the picker is disabled while IS NULL or IS NOT NULL is
        ' selected.
        If selecteditem = "IS NULL" OrElse selecteditem = "IS NOT NULL" Then
            Me.Enabled = False
        Else
            Me.Enabled = True
        End If
    End Sub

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

End Class
