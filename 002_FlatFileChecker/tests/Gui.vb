Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the window program's forms in this process as the program does, under the display
''' that xvfb-run gives, and reaches their controls by name.
''' </summary>
Friend Module Gui

    Private ReadOnly Program As Assembly = GetType(FlatFileChecker.MainForm).Assembly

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

    Public Function Field(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function

    ''' <summary>The program's My.Settings.</summary>
    Public ReadOnly Property Settings() As Configuration.ApplicationSettingsBase
        Get
            Return CType(Program.GetType("FlatFileChecker.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        End Get
    End Property

    ''' <summary>
    ''' Clicks what opens a modal dialog and hands the dialog, once shown, to the given action.
    ''' </summary>
    Public Sub WithDialog(Of T As Form)(ByVal open As Action, ByVal use As Action(Of T))
        Dim handler As EventHandler = Nothing
        handler = Sub(sender, e)
                      Dim dialog As T = TryCast(Form.ActiveForm, T)
                      If dialog Is Nothing Then
                          For Each f As Form In Application.OpenForms
                              If TypeOf f Is T AndAlso f.Visible Then dialog = CType(f, T)
                          Next
                      End If
                      If dialog Is Nothing Then Return
                      RemoveHandler Application.Idle, handler
                      use(dialog)
                  End Sub
        AddHandler Application.Idle, handler
        open()
        RemoveHandler Application.Idle, handler
    End Sub

End Module
