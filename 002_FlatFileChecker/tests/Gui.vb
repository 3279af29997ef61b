Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the window program's forms in this process as the program does, under the display
''' that xvfb-run gives, and reaches their controls by name.
''' </summary>
Friend Module Gui

    Private ReadOnly Program As Assembly = GetType(FlatFileChecker.MainForm).Assembly
    Private _ui As Control

    ''' <summary>
    ''' Runs a test's steps on the one thread that runs the forms' message loop, as the program's
    ''' own thread does.
    ''' </summary>
    Public Sub Run(ByVal steps As Action)
        SyncLock Program
            If _ui Is Nothing Then
                Dim ready As New ManualResetEvent(False)
                Dim loopThread As New Thread(Sub()
                                                 _ui = New Control()
                                                 _ui.CreateControl()
                                                 ready.Set()
                                                 Application.Run()
                                             End Sub)
                loopThread.IsBackground = True
                loopThread.SetApartmentState(ApartmentState.STA)
                loopThread.Start()
                ready.WaitOne()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        _ui.Invoke(New MethodInvoker(Sub()
                                         Try
                                             steps()
                                         Catch ex As Exception
                                             failure = ex
                                         End Try
                                     End Sub))
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' A folder of its own with the given files; their names are joined to it.
    ''' </summary>
    Public Function Folder(ByVal ParamArray nameAndText As String()) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ffc-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(path)
        For i As Integer = 0 To nameAndText.Length - 1 Step 2
            File.WriteAllText(IO.Path.Combine(path, nameAndText(i)), nameAndText(i + 1))
        Next
        Return path
    End Function

    ''' <summary>MainForm as My.Application makes it, shown and loaded.</summary>
    Public Function Main() As FlatFileChecker.MainForm
        Dim form As New FlatFileChecker.MainForm()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Public Function Find(Of T As Control)(ByVal form As Control, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>A private member of a form, called as its own event handlers call it.</summary>
    Public Function [Call](ByVal target As Object, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Dim method As MethodInfo = target.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length)
        Return method.Invoke(target, args)
    End Function

    ''' <summary>A member of a form that the designer declares Friend: a menu item, a field.</summary>
    Public Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim prop As PropertyInfo = target.GetType().GetProperty(name, flags)
        If prop IsNot Nothing Then Return prop.GetValue(target)
        Return target.GetType().GetField(name, flags).GetValue(target)
    End Function

    ''' <summary>Clicks a menu item or button of a form.</summary>
    Public Sub Click(ByVal target As Object, ByVal name As String)
        Dim item As Object = Member(target, name)
        If TypeOf item Is ToolStripItem Then
            CType(item, ToolStripItem).PerformClick()
        ElseIf TypeOf item Is Button Then
            CType(item, Button).PerformClick()
        Else
            item.GetType().GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(item, New Object() {EventArgs.Empty})
        End If
    End Sub

    ''' <summary>MainForm with the schema of the folder opened, as the Open command does.</summary>
    Public Function Open(ByVal folder As String, Optional ByVal schemaFile As String = "schema.xml") As FlatFileChecker.MainForm
        Dim form As FlatFileChecker.MainForm = Main()
        [Call](form, "OpenDefinition", IO.Path.Combine(folder, schemaFile))
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>The schema that the form works on.</summary>
    Public Function Schema(ByVal form As FlatFileChecker.MainForm) As FlatFileLibrary.FlatFileSchema
        Return CType(Member(form, "_schema"), FlatFileLibrary.FlatFileSchema)
    End Function

    ''' <summary>Left-clicks a field in the source tree, which shows its rules.</summary>
    Public Function SelectColumn(ByVal form As FlatFileChecker.MainForm, ByVal source As Integer, ByVal column As Integer) As Object
        Dim tree As TreeView = Find(Of TreeView)(form, "treeSourceDefinitions")
        Dim node As TreeNode = tree.Nodes(source).Nodes(column)
        [Call](form, "treeSourceDefinitions_NodeMouseClick", tree, New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
        Return Member(form, "RulesTreeControl")
    End Function

    ''' <summary>Selects a node of the rules tree: the path of child indexes from the root.</summary>
    Public Sub SelectRule(ByVal rules As Object, ByVal ParamArray path As Integer())
        Dim tree As TreeView = CType(Member(rules, "treeChecks"), TreeView)
        Dim node As TreeNode = tree.Nodes(0)
        For Each i As Integer In path
            node = node.Nodes(i)
        Next
        tree.SelectedNode = node
    End Sub

    ''' <summary>The schema saved by the form's Save command, read back as text.</summary>
    Public Function Saved(ByVal form As FlatFileChecker.MainForm) As String
        Dim s As FlatFileLibrary.FlatFileSchema = Schema(form)
        [Call](form, "Save")
        Return Text.RegularExpressions.Regex.Replace(File.ReadAllText(s.SchemaPath), ">\s+<", "><")
    End Function

    ''' <summary>
    ''' Whether a change enabled Save, in the menu and on the toolbar. The schema is saved then, so
    ''' the next change starts from a saved schema.
    ''' </summary>
    Public Function SaveEnabled(ByVal form As FlatFileChecker.MainForm) As Boolean
        Dim enabled As Boolean = CType(Member(form, "SaveToolStripMenuItem"), ToolStripItem).Enabled AndAlso CType(Member(form, "btnSave"), ToolStripItem).Enabled
        [Call](form, "Save")
        Return enabled
    End Function

    ''' <summary>Answers the next message box with the button of that text (Yes, No, OK).</summary>
    Public Sub Answer(ByVal button As String, ByVal open As Action)
        WithDialog(Of Form)(open, Sub(box)
                                      For Each c As Control In box.Controls
                                          If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = button Then CType(c, Button).PerformClick()
                                      Next
                                  End Sub, GetType(MessageBox))
    End Sub

    ''' <summary>Drops a file on the source tree, as from a file manager.</summary>
    Public Sub Drop(ByVal form As FlatFileChecker.MainForm, ByVal file As String)
        Dim data As New DataObject(DataFormats.FileDrop, New String() {file})
        [Call](form, "SourceDefinitions_DragDrop", Find(Of TreeView)(form, "treeSourceDefinitions"), New DragEventArgs(data, 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link))
    End Sub

    ''' <summary>An open form of the given type.</summary>
    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().First()
    End Function

    ''' <summary>The program's My.Settings.</summary>
    Public ReadOnly Property Settings() As Configuration.ApplicationSettingsBase
        Get
            Return CType(Program.GetType("FlatFileChecker.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        End Get
    End Property

    ''' <summary>
    ''' Clicks what opens a modal dialog and hands the dialog, once shown, to the given action,
    ''' from a timer of the dialog's own message loop.
    ''' </summary>
    Public Sub WithDialog(Of T As Form)(ByVal open As Action, ByVal use As Action(Of T), Optional ByVal declaredIn As Type = Nothing)
        Using timer As New Windows.Forms.Timer()
            timer.Interval = 50
            Dim used As T = Nothing
            AddHandler timer.Tick, Sub(sender, e)
                                       ' A dialog still open after its action is closed, so a
                                       ' failing step ends the test instead of hanging it.
                                       If used IsNot Nothing Then
                                           timer.Stop()
                                           If used.Visible Then used.Close()
                                           Return
                                       End If
                                       used = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso (declaredIn Is Nothing OrElse f.GetType().DeclaringType Is declaredIn))
                                       If used IsNot Nothing Then use(used)
                                   End Sub
            timer.Start()
            open()
        End Using
    End Sub

End Module
