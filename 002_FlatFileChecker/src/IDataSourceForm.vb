' Defines a form that exposes a data source, shows an error message, and reopens over an owner
' form, returning a DialogResult.
Imports FlatFileLibrary.DataSources
Imports System.Windows.Forms
Public Interface IDataSourceForm

    ReadOnly Property Datasource() As DataSource
    Sub SetError(ByVal message As String)
    Function Reopen(ByVal owner As Form) As DialogResult
End Interface
