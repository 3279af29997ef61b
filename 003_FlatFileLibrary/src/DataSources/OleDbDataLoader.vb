' Loads rows from an OLE DB table into an OleDbDataSource. Load stores the wait handle in
' stopProcess, then opens the source's connection. It builds a SELECT of the columns to load from
' the source's table and hands each reader row to the source's AddRecord. Reader and connection
' are closed in a Finally block. Only after reading succeeds is the source header set from the
' same column names, and the Loading and Loaded events bracket the whole run.
Option Explicit On

Imports System.Data.OleDb

Namespace DataSources

    Public Class OleDbDataLoader
        Inherits DataLoader

        Private Property OleDbSource() As OleDbDataSource

        Public Sub New(ByVal source As DataSource)
            MyBase.New(source)
        End Sub

        Public Overrides Sub Load(ByVal source As DataSource, ByVal wait As System.Threading.AutoResetEvent)
            Dim rowNr As Integer, command As OleDbCommand, _reader As OleDbDataReader

            stopProcess = wait

            Me.OleDbSource = DirectCast(source, OleDbDataSource)

            OnLoading(New EventArgs)

            Me.OleDbSource.Connection.Open()
            Try
                Dim _sqlLine As String = BuildSelectStatement()
                rowNr = 0
                command = New OleDbCommand(_sqlLine, Me.OleDbSource.Connection.InnerConnection)
                _reader = command.ExecuteReader()

                While _reader.Read()

                    Me.OleDbSource.AddRecord(_reader)

                    rowNr += 1
                    ' MaxRows of zero or less means no limit. With MaxRows 3, rowNr reaches 3
                    ' right after the third row is added and the loop exits.
                    If (Me.MaxRows > 0) AndAlso rowNr >= Me.MaxRows Then
                        Exit While
                    End If
                    Me.Interrupted()


                End While

            Finally
                ' _reader is still Nothing if building the statement or ExecuteReader fails, hence
                ' the check before closing.
                If _reader IsNot Nothing Then _reader.Close()
                Me.OleDbSource.Connection.Close()
            End Try
            SetSourceHeader()

            OnLoaded(New EventArgs)
        End Sub

        Private Sub SetSourceHeader()

            Dim header As ICollection(Of String) = New List(Of String)

            For Each column As DataColumn In Me.OleDbSource.ColumnsToLoad
                header.Add(column.Name)
            Next

            ' With no columns to load, the header is left unset and only a warning is traced.
            If header.Count > 0 Then
                Me.OleDbSource.SetHeader(header)
            Else
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceWarning, "OleDb Source has no fields. Unable to load.", "OleDbSource")
            End If
        End Sub

        ''' <summary>
        ''' Example: columns A and B with table T give "SELECT A, B FROM T". Names are joined as
        ''' given, with no quoting, and with no columns the list between SELECT and FROM is empty.
        ''' </summary>
        Private Function BuildSelectStatement() As String
            Dim builderedLine = ""
            builderedLine += "SELECT "

            Dim firstLine As Boolean = True
            Dim provider As String = Me.OleDbSource.Connection.InnerConnection.Provider

            For Each column As DataColumn In Me.OleDbSource.ColumnsToLoad
                If firstLine Then
                    firstLine = False
                Else
                    builderedLine += ", "
                End If
                builderedLine += column.Name
            Next

            builderedLine += " FROM "
            builderedLine += Me.OleDbSource.TableName

            Return builderedLine
        End Function

    End Class
End Namespace
