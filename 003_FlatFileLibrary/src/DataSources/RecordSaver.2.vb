' Kinds of record saver and kinds of data source in DataSources.
Imports System.Xml
Imports System.Xml.XPath
Imports FlatFileLibrary.DataSources

Namespace DataSources
Public Enum RecordSaverType
    Dummy
    TextFile
    Database
End Enum
Public Enum SourceType
    Database
    Excel
    FlatFile
    Xml
End Enum
End Namespace
