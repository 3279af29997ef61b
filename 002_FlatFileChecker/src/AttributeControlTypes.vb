''' <summary>
''' Allowed Attribute Control Types
''' </summary>
<Flags()> _
Public Enum AttributeControlTypes
    ''' <summary>
    ''' None is zero, so HasFlag(None) is always true; compare with = instead.
    ''' </summary>
    None = 0
    ComboBox = 1
    TextBox = 2
    DateTimePicker = 3
End Enum
