''' <summary>
''' Contract for writing data errors one at a time or all together, then closing.
''' </summary>
Public Interface IDataErrorWriter
    Sub Write(ByVal dataError As DataSources.DataError)
    Sub WriteAll()
    Sub Close()
End Interface
