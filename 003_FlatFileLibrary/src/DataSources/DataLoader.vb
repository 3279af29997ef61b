Imports System.Threading

Namespace DataSources
    ''' <summary>Load the data into the source</summary>
    Partial Public MustInherit Class DataLoader
        Implements IDataLoader
        Implements IDisposable

        Public Event Loading As EventHandler Implements IDataLoader.Loading
        Public Event Loaded As EventHandler Implements IDataLoader.Loaded

        Protected Property MaxRows As Integer
        Protected Property Source As DataSource
        Protected Property stopProcess As AutoResetEvent

#Region "Methods"
        Protected Sub New(ByVal source As DataSource)
            Me.Source = source
            ' Loading and Loaded go to the source given here, not to the one passed to Load.
            AddHandler Me.Loading, AddressOf source.OnLoading
            AddHandler Me.Loaded, AddressOf source.OnLoaded
        End Sub

        Public MustOverride Overloads Sub Load(ByVal source As DataSource, ByVal wait As System.Threading.AutoResetEvent) Implements IDataLoader.Load
        Public Overloads Sub Load(ByVal source As DataSource, ByVal wait As AutoResetEvent, ByVal rows As Int32) Implements IDataLoader.Load
            ' The limit stays set on this instance for later calls of the two-argument Load.
            Me.MaxRows = rows
            Me.Load(source, wait)
        End Sub

        Public Sub OnLoading(ByVal e As EventArgs) Implements IDataLoader.OnLoading
            RaiseEvent Loading(Me, e)
        End Sub

        Public Sub OnLoaded(ByVal e As EventArgs) Implements IDataLoader.OnLoaded
            RaiseEvent Loaded(Me, e)
        End Sub

        Friend Overridable Sub Interrupted()
            ' WaitOne(0) checks without blocking. A signalled AutoResetEvent is reset by this
            ' wait, so the first check that sees the stop request uses it up. stopProcess must be
            ' assigned before this is called.
            If Me.stopProcess.WaitOne(0, False) Then
                Throw New InterruptedException("Process was interupted during validation of file: " + Source.AliasName + ".")
            End If
        End Sub

#Region " IDisposable Support "
        Private disposedValue As Boolean ' To detect redundant calls

        ''' <summary>
        ''' Detaches the source's Loading and Loaded handlers that the constructor added.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue AndAlso disposing Then
                RemoveHandler Me.Loading, AddressOf Source.OnLoading
                RemoveHandler Me.Loaded, AddressOf Source.OnLoaded
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

    End Class

End Namespace
