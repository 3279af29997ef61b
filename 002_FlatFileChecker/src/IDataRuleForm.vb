' Lets callers read the data rule held by a form through IDataRule.
Imports FlatFileLibrary

Public Interface IDataRuleForm
    ReadOnly Property DataRule() As IDataRule
End Interface
