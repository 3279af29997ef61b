''' <summary>
''' Contract for a column tied to a data source that accepts rules.
''' </summary>
Public Interface IDataColumn
    Property DataSouce() As IDataSource
    Sub AddRule(ByVal rule As IDataRule)
End Interface
