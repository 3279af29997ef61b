' Loads a flat file into its table and records where each row came from. It skips the configured
' rows, then either parses the header or keeps the raw header line. Records are read one at a time
' through the file's ReadRecord and added through AddLine. Each added row gets an entry in
' TableToSource with its first physical line and line count. Bad records are collected and
' reported in one FormatTableException after the reader is closed. Load then numbers the loaded
' columns, followed by the expression columns.
Imports System.IO
Imports System.Threading

Namespace DataSources

    ''' <summary>
    ''' Loads records of a flat file into its table.
    ''' </summary>
    Public Class FlatFileLoader
        Inherits DataLoader

        Private _headerLine As String
        ''' <summary>
        ''' Next table row number, starting at 1 during a load; -1 before any load.
        ''' </summary>
        Private _line_number As Int32 = -1

        Public Sub New(ByVal flatfile As DataSource)
            MyBase.New(flatfile)
            ' A value of -1, or any value of 0 or less, means no row limit, since the loop checks
            ' MaxRows > 0.
            MaxRows = -1
        End Sub

        Public Overrides Sub Load(ByVal source As DataSource, ByVal wait As AutoResetEvent)
            Me.Source = source
            Dim badLines As ICollection(Of Int32)
            Dim column As DataColumn
            Dim fileSource As FlatFile = TryCast(source, FlatFile)
            If fileSource Is Nothing Then
                Throw New ArgumentException("Wrong type of data source. FlatFile was expected", "source")
            End If
            stopProcess = wait
            OnLoading(New EventArgs())
            badLines = New List(Of Int32)
            Dim fullPath As String = fileSource.GetFullPath()
            Trace.WriteLineIf(DefaultSwitch.TraceInfo, "Loading " & source.AliasName, "Loading File")
            Trace.WriteLineIf(DefaultSwitch.TraceInfo, "File path - " & fullPath, "Loading File")

            Dim valid As Boolean
            Dim columnIndex As Int32
            Dim reader As StreamReader
            Dim lineInFile As Int32
            Dim recordSize As Int32
            Dim i As Int32
            Dim values() As String

            If Not File.Exists(fullPath) Then
                Trace.WriteLineIf(DefaultSwitch.TraceError, "File not found for the load - " & fullPath, "Error")
                Throw New FileNotFoundException("File not found for the load - " & source.AliasName & " - " & fullPath & ".", fullPath)
            End If

            reader = Nothing
            valid = True
            Try
                reader = New StreamReader(fullPath)
                ' Skip rows before the header.
                If fileSource.SkipRows > 0 Then
                    For i = 1 To fileSource.SkipRows
                        reader.ReadLine()
                    Next
                End If

                If fileSource.HasHeader Then
                    Trace.WriteLineIf(DefaultSwitch.TraceInfo, "Matching header in file " & fileSource.AliasName & " to fields in the schema.", "Info")
                    If fileSource.MatchHeader Then
                        ' LoadHeader consumes the header line. On failure the reader is closed and
                        ' the error points at row 1.
                        If Not fileSource.LoadHeader(reader) Then
                            Trace.WriteLineIf(DefaultSwitch.TraceError, "Failed to load header for " & fileSource.AliasName, "Error")
                            reader.Close()
                            Throw New FormatTableException("Failed to load header.", source, 1)
                        End If
                    Else
                        ' Without matching, the header is left empty and the raw line is kept for
                        ' FlatFile.HeaderLine.
                        fileSource.SetHeader(New List(Of String))
                        Trace.WriteLineIf(DefaultSwitch.TraceInfo, "Not matching header to fields in the schema.", "Info")
                        _headerLine = reader.ReadLine()
                    End If
                Else
                    Trace.WriteLineIf(DefaultSwitch.TraceInfo, "File " & fileSource.AliasName & " does not have header.", "Info")
                End If

                ' These steps run after any header has been read, so they see the header names the
                ' file provided.
                If fileSource.FileType = EnumFileType.Delimited Then
                    CType(fileSource, DelimitedFile).SetIndexes()
                End If
                fileSource.CheckColumns()
                fileSource.Reset()
                fileSource.ColumnsToLoadSort()

                _line_number = 1
                recordSize = 1
                fileSource.TableToSource = New Dictionary(Of Int32, FlatFileLine)
                ' The map was just replaced with an empty one, so this takes the base class
                ' numbering for row 1.
                lineInFile = fileSource.RowInSource(1)
                While Not reader.EndOfStream
                    recordSize = 0
                    ' ReadRecord reports through recordSize how many physical lines it consumed.
                    ' When it returns Nothing, no row is added, but lineInFile still moves past
                    ' those lines.
                    values = fileSource.ReadRecord(reader, recordSize)
                    If values IsNot Nothing Then
                        fileSource.TableToSource.Add(_line_number, New FlatFileLine(lineInFile, recordSize))
                        Try
                            If Not fileSource.AddLine(values) Then
                                valid = False
                                badLines.Add(_line_number)
                                Trace.WriteLineIf(DefaultSwitch.TraceError, "Error while parsing record at line number: " & fileSource.RowInSource(_line_number).ToString() & " in file " & fileSource.AliasName & ". Number of fields in line does not match the header.", "Error")
                            End If
                        Catch ex As FormatTableException
                            fileSource.Reset()
                            valid = False
                            ex.Rows.Add(_line_number)
                            Throw
                        End Try
                        ' A multi-line record is still added but marks the load invalid. It is not
                        ' added to badLines, so the final exception does not list it.
                        If Not fileSource.AllowCarriageReturn AndAlso recordSize > 1 Then
                            Trace.WriteLineIf(DefaultSwitch.TraceError, "Value contains carriage return at line: " & fileSource(_line_number).ToString() & ".", "Error")
                            valid = False
                        End If
                        _line_number += 1
                    End If
                    lineInFile += recordSize
                    ' With MaxRows 10, the loop stops once the tenth row has been added and
                    ' _line_number has become 11.
                    If MaxRows > 0 AndAlso _line_number > MaxRows Then
                        Exit While
                    End If
                    Interrupted()
                End While
            Finally
                If reader IsNot Nothing Then
                    reader.Close()
                End If
            End Try

            If Not valid Then
                ' Raised only after the Finally block has closed the reader, carrying every row
                ' whose field count did not match.
                Throw New FormatTableException("File contains records with wrong format.", source, badLines)
            End If

            ' Loaded columns get indexes 0 to n-1 in ColumnsToLoad order, and expression columns
            ' continue from n.
            columnIndex = 0
            For Each column In fileSource.ColumnsToLoad
                column.Index = columnIndex
                columnIndex += 1
            Next
            For Each column In fileSource.Expressions
                column.Index = columnIndex
                columnIndex += 1
            Next

            ' Resetting means any row limit applies to a single load only.
            MaxRows = -1
            OnLoaded(New EventArgs())
        End Sub

        Friend ReadOnly Property HeaderLine() As String
            Get
                Return _headerLine
            End Get
        End Property

    End Class

End Namespace
