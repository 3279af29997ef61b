' Defines what a control for one attribute condition must offer: its value, comparison operator,
' condition text, control type and attribute, plus a way to place itself on a panel.
Imports System.Windows.Forms
Imports FlatFileLibrary

Public Interface IAttributeControl
    ReadOnly Property AttributeValue() As String
    ReadOnly Property AttributeOperator() As EnumOperator
    ReadOnly Property ConditionVisible() As Boolean
    Property ConditionText() As String
    Sub AddToForm(ByVal owner As Panel, ByVal comboEnabled As Boolean)
    ReadOnly Property Type() As AttributeControlTypes
    ReadOnly Property Attribute() As String

End Interface
