''' <summary>
''' Wraps a free-text TextBox as an attribute filter input whose value is its text as typed.
''' AddToForm places it on a panel with an operator drop-down, and AttributeOperator passes that
''' operator and the text to ConditionTypeParser. Its operator list is the only one here with IN and
''' BETWEEN, which fit free text that can hold a list or a range.
''' </summary>
Public Class AttributeTextBox
    Inherits System.Windows.Forms.TextBox
    Implements IAttributeControl

    Private WithEvents _operator_combo As ComboBox
    Friend Sub New(ByVal attribute As String)
        MyBase.New()
        _attribute_name = attribute
        Me.Name = attribute
    End Sub

    Private _attribute_name As String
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
            Return AttributeControlTypes.TextBox
        End Get
    End Property

    Public ReadOnly Property AttributeValue() As String Implements IAttributeControl.AttributeValue
        Get
            ' Gives the raw text, so an empty box yields an empty string where the combo and date
            ' controls give Nothing.
            Return Me.Text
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
            ' IN and BETWEEN are offered only by this control. The typed text carries their
            ' operands, and GetOperatorType interprets it.
            .Items.Add("IN")
            .Items.Add("BETWEEN")
            .Items.Add("IS NULL")
            .Items.Add("IS NOT NULL")
        End With
        _operator_combo.Width = 70
        _operator_combo.Enabled = comboEnabled
        ' The operator box goes 80 pixels to the left of this control's current Location, so the
        ' control must be positioned before this call.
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
    Dim _operator As String

    Private Sub _operator_combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _operator_combo.SelectedIndexChanged
        Dim selecteditem As String = _operator_combo.SelectedItem.ToString
        ' Disabling the text box for IS NULL and IS NOT NULL stops an operand being typed where
        ' none is used.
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
