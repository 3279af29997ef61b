''' <summary>Represents action that moves the entire record to a different file and deletes it from the data file.</summary>
''' <remarks>Extra lines are created as records that failed check with Move action.</remarks>
Public Class MoveRow
    Inherits RowAction
    Implements IDisposable

    ''' <summary>
    ''' The column comes from the check, and the base constructor throws if it is Nothing.
    ''' </summary>
    Public Sub New(ByVal check As IDataRule)
        MyBase.New(check, check.Column)
    End Sub

    Public Sub New(ByVal toPath As String, ByVal check As IDataRule)
        Me.New(check)
        Me._path = toPath
    End Sub

#Region " New "
    ''' <summary>Creates an instance of Move action from a definition in an XML document.</summary>
    ''' <param name="definition"><see cref="System.Xml.XmlNode">XmlNode</see> containing initialisation data for the action. Used by <see cref="RowActionCreator.Create">RowActionCreator.Create</see> function.</param>
    ''' <param name="check"><see cref="IRowCheck">check</see> that produces the action initiated by this constructor.</param>
    Public Sub New(ByVal definition As Xml.XPath.IXPathNavigable, ByVal check As IDataRule)
        ' The Path attribute is required. Any path is accepted here, unlike the FilePath
        ' setter.
        Me.New(check)
        If definition Is Nothing Then Throw New ArgumentException("Definition parameter is not provided in initialiser for MoveRow.", "definition")

        Dim nav As Xml.XPath.XPathNavigator = definition.CreateNavigator
        Me._path = nav.GetAttribute("Path", "")

        If String.IsNullOrEmpty(Me._path) Then
            Throw New Xml.XmlException("Path attribute is missing in the Move element")
        End If
    End Sub

    ''' <summary>
    ''' Path goes on the first child, the Move element, not on the Action wrapper.
    ''' </summary>
    Friend Overrides Function GetNode() As Xml.XmlNode
        Dim _node As Xml.XmlNode = MyBase.GetNode
        CustomGeneralFunctions.XmlNodeAppendAttribute(_node.FirstChild, "Path", Me._path)
        Return _node
    End Function

#End Region

#Region " Properties "
    ' Full path to the file
    Private _path As String
    ' Full path to the file stored in the Column.DataSource
    Private _curr_path As String

    ''' <summary>
    ''' The path is resolved once and cached. The first read deletes any existing file there and
    ''' creates the directory. A non-flat-file source returns Nothing without caching, so every
    ''' read traces the warning again.
    ''' </summary>
    Public ReadOnly Property CurrentPath() As String
        Get
            Dim ext_path As String

            'Only create path the first time - adds extra directories if it were to create a new file each time
            If String.IsNullOrEmpty(Me._curr_path) = True Then

                Select Case Me.Column.ColumnType
                    Case DataColumnType.File
                        Me._curr_path = CType(Me.Column, DataSources.FileColumn).GetFullPath(Me._path)
                    Case Else
                        If Me.Column.DataSource.SourceType = DataSources.SourceType.FlatFile Then
                            Me._curr_path = CType(Me.Column.DataSource, DataSources.FlatFile).GetFullPath(Me._path)
                        Else
                            Trace.WriteIf(GlobalErr.DefaultSwitch.TraceWarning, "Move row action can only be used with flat files.")
                            Return Nothing
                        End If
                End Select

                ext_path = IO.Path.GetDirectoryName(Me._curr_path) & "\"
                If IO.File.Exists(Me._curr_path) = True Then
                    IO.File.Delete(Me._curr_path)
                End If

                If IO.Directory.Exists(ext_path) = False Then
                    IO.Directory.CreateDirectory(ext_path)
                End If
            End If
            Return Me._curr_path
        End Get
    End Property


    ''' <summary>Gets or sets full path to the file. The action will copy the records to a file with this filepath.</summary>
    Public Property FilePath() As String
        Get
            Return Me._path
        End Get
        Set(ByVal value As String)
            ' The setter accepts only a file that already exists. Any other value sets the
            ' path to Nothing.
            If IO.File.Exists(value) Then
                Me._path = value
            Else
                Me._path = Nothing
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceWarning, "File name is wrong: " & value & ".", "Warning")
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceWarning, "Path was set to Nothing.", "Warning")
            End If
        End Set
    End Property

    Public Overrides Function Type() As EnumActionType
        Return EnumActionType.Move
    End Function

#End Region

#Region " Methods "

    ''' <summary>
    ''' The body is empty, so moved records are never written to the valid file.
    ''' </summary>
    Friend Overrides Sub WriteToValid(ByVal stream As DataSources.RecordSaver, ByVal line As String, ByVal row As Integer)
    End Sub

    ''' <summary>
    ''' For non-flat-file sources the flag stays False, so every write calls this again.
    ''' </summary>
    Public Overridable Sub InitiateOutput()
        If Column.DataSource.SourceType = DataSources.SourceType.FlatFile Then
            Dim ff As DataSources.FlatFile = CType(Me.Column.DataSource, DataSources.FlatFile)

            IO.File.Delete(Me.CurrentPath)
            ' The flag is set before the header is written, because writing the header through
            ' WriteToExtra would otherwise call InitiateOutput again.
            Me._output_initiated = True

            If Me.Column.DataSource.HasHeader Then
                WriteToExtra(ff.HeaderLine)
            End If
        End If
    End Sub

#Region " Output functions "

    Private _stream_writer As IO.StreamWriter

    Private _output_initiated As Boolean

    Friend Property OutputInitiated() As Boolean
        Get
            Return Me._output_initiated
        End Get
        Set(ByVal value As Boolean)
            Me._output_initiated = value
        End Set
    End Property

    Friend Overrides Function WriteToExtra(ByVal line As String, ByVal row As Integer) As Boolean

        If Me.OutputInitiated = False Then
            Me.InitiateOutput()
        End If

        ' The file is opened in append mode and closed after every line, so each record
        ' reaches disk at once. Finally closes the writer even when the write fails.
        Try
            If Me._stream_writer Is Nothing Then
                Me._stream_writer = New IO.StreamWriter(Me.CurrentPath, True)
            End If
            Me._stream_writer.WriteLine(line)
        Finally
            Me.Close()
        End Try
        Return True

    End Function

    Public Sub Close()
        If Me._stream_writer IsNot Nothing Then
            Me._stream_writer.Close()
        End If
        Me._stream_writer = Nothing

    End Sub

    ''' <summary>
    ''' Clearing the flag makes the next write delete the file and write the header again.
    ''' </summary>
    Public Overrides Sub Reset()
        MyBase.Reset()
        Me.OutputInitiated = False
    End Sub

#End Region

    Public Overrides ReadOnly Property TargetText() As String
        Get
            Return Me.FilePath
        End Get
    End Property

    Public Overrides Function Clone() As Object
        Return New MoveRow(Me._path, Me.Check)
    End Function


#Region " IDisposable "
    ''' <summary>
    ''' WriteToExtra closes the writer after every line, so there is normally nothing left to
    ''' close here.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Me._stream_writer IsNot Nothing Then Me._stream_writer.Close()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

#End Region

End Class
