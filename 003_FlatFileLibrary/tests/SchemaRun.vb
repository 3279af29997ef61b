Imports System.IO
Imports System.Threading
Imports FlatFileLibrary.DataSources

''' <summary>
''' Writes a schema and its data files into a folder of their own, loads the schema as the
''' programs do and runs its checks, keeping each data error as "Alias.Column=Value".
''' </summary>
Friend Class SchemaRun
    ''' <summary>
    ''' A new folder under the temp path for each instance, so runs do not share files.
    ''' </summary>
    Public ReadOnly Folder As String
    ''' <summary>
    ''' Grows with every Run of this instance; nothing here clears it.
    ''' </summary>
    Public ReadOnly Errors As New List(Of String)
    ''' <summary>
    ''' Set by Load. Run loads only while it is Nothing, so a schema loaded or edited beforehand is
    ''' run as it stands.
    ''' </summary>
    Public Schema As FlatFileSchema
    Public Result As Boolean

    ''' <summary>
    ''' Arguments come in name and text pairs; an odd count throws at the last name.
    ''' </summary>
    Public Sub New(ByVal ParamArray nameAndText As String())
        Folder = Path.Combine(Path.GetTempPath(), "ffl-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        For i As Integer = 0 To nameAndText.Length - 1 Step 2
            File.WriteAllText(Path.Combine(Folder, nameAndText(i)), nameAndText(i + 1))
        Next
    End Sub

    ''' <summary>
    ''' Passing attributes replaces both log settings, not just one of them.
    ''' </summary>
    Public Shared Function Xml(ByVal body As String, Optional ByVal attributes As String = "ErrorLog=""errors.txt"" ExecutionLog=""execution.txt""") As String
        Return "<?xml version=""1.0""?>" & vbLf & "<?xml-stylesheet type='text/xsl' href='schema.xslt'?>" & vbLf &
            "<ValidationSchema Name=""Test"" " & attributes & ">" & body & "</ValidationSchema>"
    End Function

    Public Function Load(Optional ByVal schemaFile As String = "schema.xml") As SchemaRun
        Schema = New FlatFileSchema(Path.Combine(Folder, schemaFile))
        Return Me
    End Function

    Public Function Run(Optional ByVal schemaFile As String = "schema.xml") As SchemaRun
        If Schema Is Nothing Then Load(schemaFile)
        For Each source As DataSource In Schema.DataSources
            AddHandler source.Validated, AddressOf SourceValidated
        Next
        ' If Validated is raised before RunChecks returns, the event is already set and WaitOne
        ' passes at once. Otherwise the wait lasts up to 60 seconds.
        Dim done As New ManualResetEvent(False)
        AddHandler Schema.Validated, Sub(sender, e)
                                         Result = e.Result
                                         done.Set()
                                     End Sub
        Schema.RunChecks()
        If Not done.WaitOne(60000) Then Throw New TimeoutException("The checks did not end.")
        Return Me
    End Function

    Private Sub SourceValidated(ByVal sender As Object, ByVal e As SourceValidatedEventArgs)
        For Each dataError As DataError In CType(sender, DataSource).Errors
            ' Each error becomes Alias.Column=Value, and a blank value leaves nothing after the
            ' equals sign.
            Errors.Add(dataError.Column.DataSource.AliasName & "." & dataError.Column.Name & "=" & dataError.Value)
        Next
    End Sub

    Public Function Text(ByVal name As String) As String
        Return File.ReadAllText(Path.Combine(Folder, name))
    End Function

    Public Function Files(ByVal pattern As String) As String()
        Return Directory.GetFiles(Folder, pattern)
    End Function
End Class
