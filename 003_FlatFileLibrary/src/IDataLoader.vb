' Contract for loading a data source, with or without a row count, taking an AutoResetEvent. It
' also raises Loading and Loaded events through public On methods.
Imports System.Threading

Public Interface IDataLoader


    Sub Load(ByVal source As FlatFileLibrary.DataSources.DataSource, ByVal wait As AutoResetEvent, ByVal rows As Integer)
    Sub Load(ByVal source As FlatFileLibrary.DataSources.DataSource, ByVal wait As AutoResetEvent)

    'Events
    Event Loading As EventHandler
    Event Loaded As EventHandler

    Sub OnLoading(ByVal e As EventArgs)
    Sub OnLoaded(ByVal e As EventArgs)


End Interface
