Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports FlatFileLibrary.DataSources

''' <summary> RecordSaver that saves records to a file. </summary>
Public Class FileRecordSaver : Inherits RecordSaver : Implements IDisposable

    'Target File that ValidRecordWriter writes data to
    Private _path As String
    Private _stream_writer As StreamWriter

    ''' <summary>
    ''' False means an existing target file makes Initiate throw instead of overwriting it.
    ''' </summary>
    Private _override As Boolean = False
    ''' <summary> Full path of the target file.</summary>
    Private fullpath As String
    ''' <summary> Temporary copy of the file in the backup folder </summary>
    Private _copy_file_path As String
    ''' <summary> Location of the temporary copy of the file </summary>
    ''' <value> Location of the temporary copy of the file </value>
    Private ReadOnly Property CopyFilePath() As String
        Get
            ' The name is built once and cached, because it holds a timestamp. Close and
            ' onErrorCleanUp must see the same name the copy was saved under. For example,
            ' data.txt becomes data_Temp_Copy_ plus 14 timestamp digits plus .txt, in the same
            ' folder.
            If String.IsNullOrEmpty(_copy_file_path) Then
                _copy_file_path = System.IO.Path.GetDirectoryName(fullpath) + "\" + System.IO.Path.GetFileNameWithoutExtension(fullpath) + "_Temp_Copy_" + Date.Now.ToString("yyyyMMddHHmmss") + System.IO.Path.GetExtension(fullpath)
            End If
            Return _copy_file_path
        End Get
    End Property


    ''' <summary> Initialize a new instance of the FileRecordSaver based on the XmlDefinition of the record saver and the Schema it belongs to. </summary>
    ''' <param name="definition"> Xml Definition of a record saver. </param>
    ''' <param name="schema">     Schema this record saver belongs to. </param>
    Public Sub New(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema)
        If definition Is Nothing Then
            Throw New ArgumentException("Definition is not provided for RecordSaver initialiser.", "definition")
        End If

        Dim defintionNavigator As XPathNavigator = definition.CreateNavigator

        ' This constructor never sets _override, so savers built from a definition never
        ' overwrite an existing file.
        Me.Schema = schema

        _path = defintionNavigator.GetAttribute("Path", "")
        If String.IsNullOrEmpty(_path) Then
            Throw New Xml.XmlException("Path attribute must be provided in FileRecordSaver")
        End If
    End Sub

    ''' <param name="path">        This is the path to the target file to which records are saved. </param>
    ''' <param name="schema">      Schema which this record saver belongs to. </param>
    Public Sub New(ByVal path As String, ByVal schema As FlatFileSchema)
        Me.New(path, schema, False)
    End Sub
    ''' <param name="override">    Specifies whether schema is allowed to override the target file. </param>
    ''' <param name="path">        This is the path to the target file to which records are saved. </param>
    ''' <param name="schema">      Schema which this record saver belongs to. </param>
    Public Sub New(ByVal path As String, ByVal schema As FlatFileSchema, ByVal [override] As Boolean)
        If String.IsNullOrEmpty(path) Then
            Throw New ArgumentException("Path should be provided for initialization of FileValidWriter.")
        End If
        _path = path
        Me.Schema = schema
        _override = [override]
    End Sub

    ''' <summary>
    ''' The order matters. The cached backup name is cleared so each run gets a fresh one.
    ''' DataSource is set before GetFullPath because path expressions are evaluated against it.
    ''' The backup copy is taken before the StreamWriter truncates the file.
    ''' </summary>
    Friend Overloads Overrides Sub Initiate(ByVal sourceTable As DataSource)
        'reset temporary copy file path.
        _copy_file_path = Nothing
        'replace the tags no matter what and get full path
        MyBase.DataSource = sourceTable
        fullpath = Me.GetFullPath()
        If Not _override AndAlso File.Exists(fullpath) Then

            Throw New IOException("Can not override the file that already exists: " + Me.Path + ".")
        End If

        'lets create a temporary copy of the file.
        If _override AndAlso File.Exists(fullpath) Then
            System.IO.File.Copy(fullpath, Me.CopyFilePath, True)
        End If

        Dim directory As String = System.IO.Path.GetDirectoryName(fullpath)
        If (String.IsNullOrEmpty(directory)) = False AndAlso (IO.Directory.Exists(directory) = False) Then
            IO.Directory.CreateDirectory(directory)
        End If

        _stream_writer = New StreamWriter(Me.fullpath)
    End Sub


    ''' <summary>
    ''' Runs only when a backup was taken. The writer is closed first so the target is not held
    ''' open while the backup is copied over it. The backup itself is removed by Close.
    ''' </summary>
    Friend Overrides Sub onErrorCleanUp()
        If String.IsNullOrEmpty(fullpath) = False AndAlso File.Exists(CopyFilePath) Then
            'first make sure we closed the file.
            If _stream_writer IsNot Nothing Then
                _stream_writer.Close()
            End If

            System.IO.File.Copy(CopyFilePath, fullpath, True)

        End If
    End Sub

    Public Overrides Sub SaveLine(ByVal line As String)
        _stream_writer.WriteLine(line)
    End Sub

    ''' <summary>
    ''' Deletes the backup. After this, an overwritten file can no longer be restored.
    ''' </summary>
    Public Overrides Sub Close()
        If _stream_writer IsNot Nothing Then
            _stream_writer.Close()
        End If
        If System.IO.File.Exists(CopyFilePath) Then
            System.IO.File.Delete(CopyFilePath)
        End If
    End Sub

    ''' <summary>
    ''' An empty header writes nothing, not a blank line.
    ''' </summary>
    Public Overrides Sub WriteHeader(ByVal line As String)
        If Not String.IsNullOrEmpty(line) Then
            SaveLine(line)
        End If
    End Sub

    ''' <summary>  Path to the target file that Valid Records are written to. </summary>
    ''' <value> Path to the target file that Valid Records will be written to. </value>
    ''' <returns>Path to the target file that Valid Records has been written to. </returns>
    Public Property Path() As String
        Get
            Return Me._path
        End Get
        Set(value As String)
            _path = value
        End Set
    End Property

    ''' <summary> Given a path replaces all substitute characters with their respective
    ''' value and gets the full path based on working directory.
    ''' </summary>
    ''' <returns>Path with tags replaced and file should be located.</returns>
    Public Function GetFullPath() As String
        ' Flat-file sources give the expression evaluator their own context for replacing tags
        ' in the path.
        If MyBase.DataSource.SourceType = SourceType.FlatFile Then
            Dim eval As New EvaluateFlatFileExpression(DirectCast(MyBase.DataSource, FlatFile))
            Return Me.Schema.AbsolutePath(ReplaceExpression.Evaluate(Me._path, Me.Schema, eval))
        Else
            Return Me.Schema.AbsolutePath(ReplaceExpression.Evaluate(Me._path, Me.Schema))
        End If
    End Function

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Closes the writer once. The backup file is left in place.
        If Not Me.disposedValue Then
            If _stream_writer IsNot Nothing Then
                _stream_writer.Close()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Overrides ReadOnly Property RecordSaverType As RecordSaverType
        Get
            Return DataSources.RecordSaverType.TextFile
        End Get
    End Property

    Public Overrides Function GetNode() As Xml.XmlNode
        Dim node As XmlNode = MyBase.GetNode()
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Path", Me.Path)
        Return node
    End Function

    Public Overrides Sub SaveRecord(record As IList(Of String))
        If (Me.DataSource.SourceType = SourceType.FlatFile) Then
            Dim flatSource As FlatFile = DirectCast(Me.DataSource, FlatFile)
            Me.SaveLine(flatSource.JoinLine(record))
        Else
            ' Values from non-flat-file sources are joined with commas as they stand, without
            ' quoting.
            Dim line As String = ""
            Dim first As Boolean = True
            For Each value As String In record
                If first Then
                    first = False
                Else
                    line += ","
                End If
                line += value
            Next
            Me.SaveLine(line)
        End If

    End Sub

End Class
