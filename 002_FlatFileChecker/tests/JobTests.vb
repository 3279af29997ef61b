Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' The window program's jobs, each from MainForm as a user drives it.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' A folder with the shared schema as orders.xml and three data rows. The second row has Qty 0,
    ''' which fails the schema's Qty rule Value greater than 0, so tests that run the checks find
    ''' exactly that row in error.
    ''' </summary>
    Private Shared Function Orders() As String
        Return Gui.Folder("orders.xml", MainFormTests.Schema, "orders.csv", "Id,Qty" & vbLf & "1,2" & vbLf & "2,0" & vbLf & "3,5" & vbLf)
    End Function

    ''' <summary>
    ''' Root nodes of this tree are the sources, and their children are the fields, so
    ''' Nodes(0).Nodes(1) is the second field of the first source.
    ''' </summary>
    Private Shared Function Tree(ByVal form As FlatFileChecker.MainForm) As TreeView
        Return Gui.Find(Of TreeView)(form, "treeSourceDefinitions")
    End Function

    <Fact>
    Public Sub SchemaIsOpenedByDropAndRecentMenuSavedAndReloadedAfterAnOutsideEdit()
        Gui.Run(Sub()
            Dim folder As String = Orders()
            ' other.xml differs only by the alias Other, so the text of the root node tells which
            ' schema is open.
            File.WriteAllText(Path.Combine(folder, "other.xml"), MainFormTests.Schema.Replace("Alias=""Orders""", "Alias=""Other"""))
            Dim schemaFile As String = Path.Combine(folder, "orders.xml")
            Using form As FlatFileChecker.MainForm = Gui.Main()
                Gui.Drop(form, Path.Combine(folder, "other.xml"))
                ' Each drop opens a schema and adds it to the recent list. After the second drop,
                ' orders.xml is the one open.
                Gui.Drop(form, schemaFile)
                Dim recent As ToolStripMenuItem = CType(Gui.Member(form, "menRecentItems"), ToolStripMenuItem)
                ' Recent items are matched by their text, which is the full path of the schema
                ' file.
                recent.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = Path.Combine(folder, "other.xml")).PerformClick()
                Assert.Equal("Other", Tree(form).Nodes(0).Text)
                recent.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = schemaFile).PerformClick()
                Assert.Equal("Orders", Tree(form).Nodes(0).Text)
                ' The schema opened last is edited outside, before any save; the prompt is answered
                ' after its five-second quiet period, and comes once.
                Gui.WithDialog(Of Form)(Sub()
                                            ' Rewrites the open schema with the alias Edited. The
                                            ' loop then pumps messages for up to 30 seconds until
                                            ' the tree shows the reload, which can only happen
                                            ' after Yes is clicked in the prompt.
                                            File.WriteAllText(schemaFile, MainFormTests.Schema.Replace("Alias=""Orders""", "Alias=""Edited"""))
                                            Dim until As Date = Now.AddSeconds(30)
                                            While Tree(form).Nodes(0).Text <> "Edited" AndAlso Now < until
                                                Application.DoEvents()
                                            End While
                                        End Sub,
                                        Sub(box)
                                            ' Sleeping 5.5 seconds inside the timer tick blocks
                                            ' the message loop for longer than the quiet period
                                            ' before Yes is clicked.
                                            Threading.Thread.Sleep(5500)
                                            box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                                        End Sub, GetType(MessageBox))
                Assert.Equal("Edited", Tree(form).Nodes(0).Text)
                ' Pumps messages for two more seconds so that a second prompt, if one were raised,
                ' would have time to appear before the check below.
                Dim waited As Date = Now.AddSeconds(2)
                While Now < waited
                    Application.DoEvents()
                End While
                ' Message boxes are recognised as forms whose type is declared inside MessageBox,
                ' the same test that Gui.Answer uses, and none may remain open.
                Assert.Empty(Application.OpenForms.OfType(Of Form)().Where(Function(f) f.GetType().DeclaringType Is GetType(MessageBox)))
                ' The second field is Qty. Deleting it and saving must leave no Qty anywhere in
                ' the schema file.
                Tree(form).SelectedNode = Tree(form).Nodes(0).Nodes(1)
                Gui.Click(form, "mColumnDelete")
                Gui.Click(form, "SaveToolStripMenuItem")
                Assert.DoesNotContain("Qty", File.ReadAllText(schemaFile))
                Gui.Click(form, "CloseToolStripMenuItem")
                ' The schema was just saved, so Close asks nothing and the tree is emptied.
                Assert.Equal(0, Tree(form).Nodes.Count)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub FileSourceIsAddedWithItsHeaderEditedAndDeleted()
        Gui.Run(Sub()
            Dim folder As String = Orders()
            ' A second data file whose header line names its two fields, Sku and Price.
            File.WriteAllText(Path.Combine(folder, "items.csv"), "Sku,Price" & vbLf & "a,1" & vbLf)
            Using form As FlatFileChecker.MainForm = Gui.Open(folder, "orders.xml")
                Gui.WithDialog(Of FlatFileChecker.FileForm)(Sub() Gui.Click(form, "mFileAdd"),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "txtFile"), TextBox).Text = Path.Combine(folder, "items.csv")
                        CType(Gui.Member(dialog, "txtAlias"), TextBox).Text = "Items"
                        CType(Gui.Member(dialog, "rbDelimited"), RadioButton).Checked = True
                        CType(Gui.Member(dialog, "rbComma"), RadioButton).Checked = True
                        CType(Gui.Member(dialog, "ckbHasHeader"), CheckBox).Checked = True
                        ' With the header option checked, the field names are read from the first
                        ' line of items.csv.
                        Gui.Click(dialog, "btnSave")
                    End Sub)
                Dim items As TreeNode = Tree(form).Nodes(1)
                Assert.Equal({"Sku", "Price"}, items.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                ' With a field selected, the source commands leave it alone.
                Tree(form).SelectedNode = items.Nodes(0)
                ' These commands are clicked outside WithDialog, so a modal dialog opened here
                ' would block the test. With a field node selected, they must do nothing.
                For Each command As String In {"mFileEdit", "mFileCopy", "mFilePreview"}
                    Gui.Click(form, command)
                Next
                Tree(form).SelectedNode = items
                Gui.WithDialog(Of FlatFileChecker.FileForm)(Sub() Gui.Click(form, "mFileEdit"),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "txtAlias"), TextBox).Text = "Goods"
                        Gui.Click(dialog, "btnSave")
                    End Sub)
                Assert.Equal("Goods", Tree(form).Nodes(1).Text)
                Tree(form).SelectedNode = Tree(form).Nodes(1)
                ' Copying the renamed source adds a third root node that carries the same two
                ' fields.
                Gui.WithDialog(Of FlatFileChecker.FileForm)(Sub() Gui.Click(form, "mFileCopy"),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "txtAlias"), TextBox).Text = "GoodsCopy"
                        Gui.Click(dialog, "btnSave")
                    End Sub)
                Assert.Equal({"Sku", "Price"}, Tree(form).Nodes(2).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                Assert.True(Gui.SaveEnabled(form))
                Tree(form).SelectedNode = Tree(form).Nodes(1)
                ' Delete asks for confirmation; Gui.Answer clicks Yes on the message box.
                Gui.Answer("Yes", Sub() Gui.Click(form, "mFileDelete"))
                Assert.True(Gui.SaveEnabled(form))
                ' Only the deleted source leaves, and the remaining sources keep their order.
                Assert.Equal({"Orders", "GoodsCopy"}, Tree(form).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub FieldsAreAddedCopiedPastedAndCalculated()
        Gui.Run(Sub()
            Using form As FlatFileChecker.MainForm = Gui.Open(Orders(), "orders.xml")
                Tree(form).SelectedNode = Tree(form).Nodes(0)
                ' A default field added under the source. The saved XML below shows it with
                ' Required="True".
                Gui.WithDialog(Of FlatFileChecker.ColumnForm)(Sub() Gui.Click(form, "mFilesAddFieldDefault"),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "txtName"), TextBox).Text = "Price"
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                Assert.True(Gui.SaveEnabled(form))
                Tree(form).SelectedNode = Tree(form).Nodes(0)
                ' A calculated field is saved in the Expressions element, not among the Columns.
                Gui.WithDialog(Of FlatFileChecker.ColumnForm)(Sub() Gui.Click(form, "mFilesAddFieldCalculated"),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "txtName"), TextBox).Text = "Double"
                        CType(Gui.Member(dialog, "txtExpression"), TextBox).Text = "CInt(Field(""Qty"")) * 2"
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                Assert.True(Gui.SaveEnabled(form))
                Tree(form).SelectedNode = Tree(form).Nodes(0).Nodes(0)
                ' Nodes(0).Nodes(0) is Id, which this edit renames to Code.
                Gui.WithDialog(Of FlatFileChecker.ColumnForm)(Sub() Gui.Click(form, "mColumnEdit"),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "txtName"), TextBox).Text = "Code"
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                ' A name already in use keeps the dialog open.
                Tree(form).SelectedNode = Tree(form).Nodes(0).Nodes(0)
                Gui.WithDialog(Of FlatFileChecker.ColumnForm)(Sub() Gui.Click(form, "mColumnEdit"),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "txtName"), TextBox).Text = "Qty"
                        ' Qty already names a field, so OK is refused. The WithDialog timer then
                        ' closes the dialog, which was still open, on its next tick.
                        Gui.Click(dialog, "btnOK")
                        Assert.True(dialog.Visible)
                    End Sub)
                Tree(form).SelectedNode = Tree(form).Nodes(0).Nodes(1)
                ' Copies Qty with its rules. Pasting it under the source as Qty2 therefore carries
                ' the Value greater than 0 rule, as the saved XML shows.
                Gui.Click(form, "mColumnCopy")
                Tree(form).SelectedNode = Tree(form).Nodes(0)
                Gui.WithDialog(Of FlatFileChecker.ColumnForm)(Sub() Gui.Click(form, "mFilePasteField"),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "txtName"), TextBox).Text = "Qty2"
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                Assert.True(Gui.SaveEnabled(form))
                Dim xml As String = Gui.Saved(form)
                Assert.Contains("<Column Name=""Code"">", xml)
                Assert.Contains("<Column Name=""Price"" Required=""True"" />", xml)
                Assert.Contains("<Column Name=""Qty2""><Value Condition=""&gt;"" Value=""0"" /></Column>", xml)
                Assert.Contains("<Expressions><Expression Name=""Double"" VB=""CInt(Field(&quot;Qty&quot;)) * 2"" /></Expressions>", xml)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub ChecksRunAndTheirErrorsAreShownAndCorrected()
        Gui.Run(Sub()
            Dim folder As String = Orders()
            Using form As FlatFileChecker.MainForm = Gui.Open(folder, "orders.xml")
                ' The status names each field as its rule starts, and the bar counts the rules done.
                Dim progress As New List(Of String)
                Dim bar As ToolStripProgressBar = CType(Gui.Member(form, "stChecksProgressBar"), ToolStripProgressBar)
                ' Records each status text together with the bar's value at that moment. For
                ' example, Orders.Qty@1 means the Qty rule started after one rule was done.
                AddHandler CType(Gui.Member(form, "LblFileInProcess"), ToolStripItem).TextChanged, Sub(sender, e) progress.Add(CType(sender, ToolStripItem).Text & "@" & bar.Value)
                Gui.Click(form, "btnRunChecks")
                Dim status As Object = Gui.Member(form, "lblStatus")
                Dim until As Date = Now.AddSeconds(30)
                ' Pumps messages until the status reads VALIDATION COMPLETE, for at most 30
                ' seconds; on a timeout, the assert after the loop fails.
                While CType(status, ToolStripItem).Text <> "VALIDATION COMPLETE" AndAlso Now < until
                    Application.DoEvents()
                End While
                Assert.Equal("VALIDATION COMPLETE", CType(status, ToolStripItem).Text)
                ' Only entries for Orders fields are compared, so other status texts set during
                ' the run are ignored.
                Assert.Equal({"Orders.Id@0", "Orders.Qty@1"}, progress.Where(Function(p) p.StartsWith("Orders.")))
                ' The preview shows the rows with errors only, then the valid ones.
                Dim shown As New List(Of String)
                Tree(form).SelectedNode = Tree(form).Nodes(0)
                Gui.WithDialog(Of FlatFileChecker.PreviewDataForm)(Sub() Gui.Click(form, "mFilePreview"),
                    Sub(dialog)
                        Dim preview As DataGridView = CType(Gui.Member(dialog, "grdDataPreview"), DataGridView)
                        For Each link As String In {"LnkErrorsFilter_LinkClicked", "lnkShowValid_LinkClicked"}
                            ' Each link handler is called directly, with no sender or arguments.
                            ' After each call, the indexes of the visible rows are recorded.
                            Gui.Call(dialog, link, Nothing, Nothing)
                            shown.Add(String.Join(",", preview.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Visible).Select(Function(r) r.Index)))
                        Next
                        dialog.Close()
                    End Sub)
                ' Row 1 (Qty 0) is the only error row, and rows 0 and 2 are the valid ones.
                Assert.Equal({"1", "0,2"}, shown)
                Dim rows As Integer = -1
                Gui.WithDialog(Of FlatFileChecker.FormDataErrors)(Sub() Gui.Click(form, "btnErrorLog"),
                    Sub(dialog)
                        Dim grid As DataGridView = CType(Gui.Member(dialog, "grdErrors"), DataGridView)
                        ' The grid and the list of rules have room as the form opens.
                        Assert.True(grid.Height > 100 AndAlso CType(Gui.Member(dialog, "lstErrorMessage"), Control).Height > 30)
                        rows = grid.Rows.Count
                        ' The user corrects the value of the error and applies the correction.
                        grid.Rows(0).Cells(3).Value = "4"
                        Gui.Call(dialog, "grdErrors_CellEndEdit", grid, New DataGridViewCellEventArgs(3, 0))
                        Gui.Click(dialog, "btnApplyCorrections")
                        dialog.Close()
                    End Sub)
                ' Exactly one error row, the one for the second record.
                Assert.Equal(1, rows)
                ' The corrected value 4 is written back to the data file. Line endings are
                ' normalised first, so CRLF or LF output compares the same.
                Assert.Equal("Id,Qty" & vbLf & "1,2" & vbLf & "2,4" & vbLf & "3,5" & vbLf, File.ReadAllText(Path.Combine(folder, "orders.csv")).Replace(vbCrLf, vbLf))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub NewerVersionIsOfferedFromTheProjectWebsite()
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        ' Port 0 lets the system pick a free port. The listener is stopped again so that
        ' HttpListener can bind to that port.
        Dim port As Integer = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Dim site As New HttpListener()
        site.Prefixes.Add("http://127.0.0.1:" & port & "/")
        site.Start()
        ' Answers one request with the body 9.9.9 and a line feed. Only one BeginGetContext is
        ' issued, so a second request would get no answer.
        site.BeginGetContext(Sub(result)
                                 Dim context As HttpListenerContext = site.EndGetContext(result)
                                 Dim body As Byte() = Text.Encoding.ASCII.GetBytes("9.9.9" & vbLf)
                                 context.Response.OutputStream.Write(body, 0, body.Length)
                                 context.Response.Close()
                             End Sub, Nothing)
        ' The setting is changed for this test only and restored in Finally, so other tests see
        ' the original value.
        Dim original As Object = Gui.Settings("ProjectWebsite")
        Gui.Settings("ProjectWebsite") = "http://127.0.0.1:" & port & "/"
        Try
            Gui.Run(Sub()
                Using form As FlatFileChecker.MainForm = Gui.Main()
                    Dim menu As ToolStripMenuItem = CType(Gui.Member(form, "menuLatestVersion"), ToolStripMenuItem)
                    ' MainForm asks the site for the latest version as it loads. The expected menu
                    ' text holds 9.9.9 without the line feed.
                    Assert.Equal(" Download v.9.9.9", menu.Text)
                End Using
            End Sub)
        Finally
            Gui.Settings("ProjectWebsite") = original
            site.Close()
        End Try
    End Sub

    Private Shared Sub Choose(ByVal dialog As Object, ByVal combo As String, ByVal item As String)
        Dim box As ComboBox = CType(Gui.Member(dialog, combo), ComboBox)
        ' Matches by the text the combo displays, through GetItemText, so items that are objects
        ' and not strings can be chosen. First throws if no item shows that text.
        box.SelectedItem = box.Items.Cast(Of Object).First(Function(i) box.GetItemText(i) = item)
    End Sub

    Private Shared Sub Grid(ByVal dialog As Form, ByVal ParamArray values As String())
        Dim rows As DataGridView = CType(Gui.Member(dialog, "grdVariables"), DataGridView)
        ' Adds one row to the grid, with the values in column order.
        rows.Rows.Add(values)
    End Sub

    <Fact>
    Public Sub LinksLogsConstantsAndThesaurusesReachTheSchema()
        Gui.Run(Sub()
            ' Adds a lookup file Items with a Sku column, which the link below uses as its primary
            ' key.
            Dim folder As String = Gui.Folder("schema.xml", MainFormTests.Schema.Replace("</ValidationSchema>",
                "<File Alias=""Items"" Name=""items.csv"" HasHeader=""True"" Delimiter="","" Lookup=""True""><Columns><Column Name=""Sku""/></Columns></File></ValidationSchema>"))
            Using form As FlatFileChecker.MainForm = Gui.Open(folder)
                Gui.WithDialog(Of FlatFileChecker.FormLinks)(Sub() Gui.Click(form, "menuItemEditLinks"),
                    Sub(dialog)
                        Choose(dialog, "cmbFile", "Orders")
                        Choose(dialog, "cmbFK", "Id")
                        Choose(dialog, "cmbLookUp", "Items")
                        Choose(dialog, "cmbPK", "Sku")
                        CType(Gui.Member(dialog, "chkEnforce"), CheckBox).Checked = True
                        Gui.Click(dialog, "btnAdd")
                        ' btnAdd puts the link into the dialog's list, and btnSave closes the
                        ' dialog.
                        Gui.Click(dialog, "btnSave")
                    End Sub)
                Assert.True(Gui.SaveEnabled(form))
                Gui.WithDialog(Of FlatFileChecker.FormErrorLogs)(Sub() Gui.Click(form, "ErrorLogsToolStripMenuItem"),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "txtDataErrors"), TextBox).Text = "data.log"
                        CType(Gui.Member(dialog, "txtExecErrors"), TextBox).Text = "exec.log"
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                Gui.WithDialog(Of FlatFileChecker.frmGlobalConstants)(Sub() Gui.Click(form, "menuGlobalVariables"),
                    Sub(dialog)
                        Grid(dialog, "MinQty", "5")
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                Assert.True(Gui.SaveEnabled(form))
                Gui.WithDialog(Of Form)(Sub() Gui.Click(form, "DefaultPathToolStripMenuItem"),
                    Sub(dialog)
                        ' The default-path prompt is a plain form with one text box, found by its
                        ' type instead of by name.
                        Dim box As TextBox = dialog.Controls.OfType(Of TextBox)().First()
                        box.Text = "data\"
                        dialog.AcceptButton.PerformClick()
                    End Sub)
                Assert.True(Gui.SaveEnabled(form))
                Gui.WithDialog(Of FlatFileChecker.ThesaurusesForm)(Sub() Gui.Click(form, "menySynonyms"),
                    Sub(dialog)
                        Grid(dialog, "colors", "colors.txt", ",")
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                ' A row whose delimiter was emptied is refused, and the schema keeps its synonyms.
                Gui.WithDialog(Of FlatFileChecker.ThesaurusesForm)(Sub() Gui.Click(form, "menySynonyms"),
                    Sub(dialog)
                        ' The row has DBNull as its delimiter. OK is refused and leaves the dialog
                        ' open, so the Cancel click that follows is what closes it.
                        CType(Gui.Member(dialog, "grdVariables"), DataGridView).Rows.Add("sizes", "sizes.txt", DBNull.Value)
                        Gui.Click(dialog, "btnOK")
                        Gui.Click(dialog, "btnCancel")
                    End Sub)
                ' The colors synonym added after the last save is the change that keeps Save
                ' enabled.
                Assert.True(Gui.SaveEnabled(form))
                Dim xml As String = Gui.Saved(form)
                Assert.Contains("<Link PrimaryKey=""Sku"" ForeignKey=""Id"" Lookup=""Items"" DataFile=""Orders"" CaseSensitive=""False""><Enforce /></Link>", xml)
                Assert.Contains("Path=""data\"" ErrorLog=""data.log"" ExecutionLog=""exec.log""", xml)
                Assert.Contains("<Constant Name=""MinQty"" Value=""5"" />", xml)
                Assert.Contains("<Synonym Name=""colors"" File=""colors.txt"" Delimiter="","" />", xml)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub PreviewEditsAndDeletesRecordsAndAppliesTheCorrections()
        Gui.Run(Sub()
            Dim folder As String = Orders()
            Using form As FlatFileChecker.MainForm = Gui.Open(folder, "orders.xml")
                Tree(form).SelectedNode = Tree(form).Nodes(0)
                Gui.WithDialog(Of FlatFileChecker.PreviewDataForm)(Sub() Gui.Click(form, "mFilePreview"),
                    Sub(dialog)
                        Dim grid As DataGridView = CType(Gui.Member(dialog, "grdDataPreview"), DataGridView)
                        ' Columns are found by header text so that the test does not depend on
                        ' their order in the grid.
                        Dim qty As Integer = grid.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.HeaderText = "Qty").Index
                        ' A user's edit of a cell: its begin and end events around the new value.
                        Gui.Call(dialog, "grdDataPreview_CellBeginEdit", grid, New DataGridViewCellCancelEventArgs(qty, 0))
                        grid.Rows(0).Cells(qty).Value = "7"
                        Gui.Call(dialog, "grdDataPreview_CellEndEdit", grid, New DataGridViewCellEventArgs(qty, 0))
                        ' Rows 2 and 3 are deleted, then row 3 is restored.
                        For Each rows As Integer() In {New Integer() {1, 2}, New Integer() {2}}
                            grid.ClearSelection()
                            For Each r As Integer In rows
                                grid.Rows(r).Selected = True
                            Next
                            ' The deleted rows stay in the grid, so index 2 still refers to the
                            ' third record when it is restored. The net result is that only the
                            ' record with Id 2 is deleted.
                            Gui.Click(dialog, If(rows.Length = 2, "menuGridViewClickDelete", "menuGridViewClickUnDelete"))
                        Next
                        ' A source that cannot be read is reported, and the corrections wait for it.
                        File.Move(Path.Combine(folder, "orders.csv"), Path.Combine(folder, "away.csv"))
                        Gui.Click(dialog, "btnApplyCorrections")
                        ' The failure is reported in the dialog, and the corrections stay pending.
                        ' After the file is moved back, the second apply writes them.
                        Assert.Contains("Failed to apply changes", CType(Gui.Member(dialog, "txtErrorMessage"), Control).Text)
                        File.Move(Path.Combine(folder, "away.csv"), Path.Combine(folder, "orders.csv"))
                        Gui.Click(dialog, "btnApplyCorrections")
                        ' The Id column is deleted from its header's menu.
                        Dim id As Integer = grid.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.HeaderText = "Id").Index
                        ' Row index -1 marks the column header. The right-click tells the header
                        ' menu which column to act on.
                        Gui.Call(dialog, "grdDataPreview_ColumnHeaderMouseClick", grid, New DataGridViewCellMouseEventArgs(id, -1, 0, 0, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)))
                        Gui.Click(dialog, "menuColumnHeaderDelete")
                        Gui.Call(dialog, "grdDataPreview_CellMouseClick", grid, New DataGridViewCellMouseEventArgs(0, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                        dialog.Close()
                    End Sub)
                ' The file keeps its Id column, because deleting a column from the header removes
                ' only the field from the schema. The edited 7 and the deleted second record reach
                ' the file.
                Assert.Equal("Id,Qty" & vbLf & "1,7" & vbLf & "3,5" & vbLf, File.ReadAllText(Path.Combine(folder, "orders.csv")).Replace(vbCrLf, vbLf))
                Assert.Equal({"Qty"}, Tree(form).Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                Assert.True(Gui.SaveEnabled(form))
                Assert.DoesNotContain("<Column Name=""Id""", Gui.Saved(form))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub RulesAreAddedGroupedAndRemoved()
        Gui.Run(Sub()
            Using form As FlatFileChecker.MainForm = Gui.Open(Orders(), "orders.xml")
                Dim rules As Object = Gui.SelectColumn(form, 0, 1)
                Gui.SelectRule(rules)
                Gui.WithDialog(Of FlatFileChecker.ValueRuleForm)(Sub() Gui.Click(rules, "menuContainerAddValue"),
                    Sub(dialog)
                        ' Picks the last source and field in each combo, guarded for an empty
                        ' list, so the rule compares with that field.
                        For Each combo As String In {"cmbFileAlias", "cmbColumn"}
                            Dim box As ComboBox = CType(Gui.Member(dialog, combo), ComboBox)
                            If box.Items.Count > 0 Then box.SelectedItem = box.Items.Cast(Of Object).Last()
                        Next
                        CType(Gui.Member(dialog, "cmbCondition"), ComboBox).SelectedItem = "<"
                        CType(Gui.Member(dialog, "txtValue"), TextBox).Text = "100"
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                Assert.True(Gui.SaveEnabled(form))
                Gui.SelectRule(rules)
                ' SelectRule with no path selects the root before each add, so the Unique rule and
                ' the OR group both go in at the top level.
                Gui.Click(rules, "menuContainerAddUnique")
                Gui.SelectRule(rules)
                Gui.Click(rules, "ORToolStripMenuItem")
                ' A rule added to a group with a Where goes before the Where.
                Dim group As Integer = CType(Gui.Member(rules, "treeChecks"), TreeView).Nodes(0).Nodes.Count - 1
                Gui.SelectRule(rules, group)
                Gui.Click(rules, "menuContainerAddWhere")
                Gui.SelectRule(rules, group)
                Gui.Click(rules, "menuContainerAddRequired")
                Assert.Equal({"Value is required", "Where"}, CType(Gui.Member(rules, "treeChecks"), TreeView).Nodes(0).Nodes(group).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                Gui.SelectRule(rules, 0)
                ' Index 0 is the schema's own Value greater than 0 rule. After it is deleted, the
                ' saved field holds Value less than 100, the OR group with Required, and Unique.
                Gui.Click(rules, "DeleteToolStripMenuItem")
                Assert.True(Gui.SaveEnabled(form))
                Dim xml As String = Gui.Saved(form)
                Assert.Contains("<Column Name=""Qty""><Value Condition=""&lt;"" Value=""100"" /><Or><Required /></Or><Unique /></Column>", xml)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub DatabaseTableSourceConnectionAndRecordSaverAreAdded()
        Gui.Run(Sub()
            Dim folder As String = Orders()
            Dim db As String = Path.Combine(folder, "shop.db")
            Dim connection As New OleDbConnection("Data Source=" & db)
            connection.Open()
            ' Two tables: customers becomes the new source, and valid_orders becomes the record
            ' saver's target.
            For Each sql As String In {"CREATE TABLE customers(code TEXT, name TEXT)", "CREATE TABLE valid_orders(id TEXT, qty INTEGER)"}
                Call New OleDbCommand(sql, connection).ExecuteNonQuery()
            Next
            connection.Close()
            Using form As FlatFileChecker.MainForm = Gui.Open(folder, "orders.xml")
                Gui.WithDialog(Of FlatFileChecker.OleDbSourceForm)(Sub() Gui.Click(form, "AddDbTableToolStripMenuItem"),
                    Sub(dialog)
                        ' A second WithDialog runs inside the first. Its own timer finds
                        ' ConnectionsForm, which here is shown modally from the source dialog. The
                        ' connection it adds goes into the schema, so cmbConnection lists shop
                        ' once the dialog closes.
                        Gui.WithDialog(Of FlatFileChecker.ConnectionsForm)(Sub() Gui.Click(dialog, "AddConnection"),
                            Sub(connections)
                                CType(Gui.Member(connections, "txtName"), TextBox).Text = "shop"
                                CType(Gui.Member(connections, "txtConnectionString"), TextBox).Text = "Data Source=" & db
                                Gui.Click(connections, "btnAdd")
                                connections.Close()
                            End Sub)
                        Choose(dialog, "cmbConnection", "shop")
                        CType(Gui.Member(dialog, "txtAlias"), TextBox).Text = "Customers"
                        CType(Gui.Member(dialog, "txtTable"), TextBox).Text = "customers"
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                Assert.Equal({"Orders", "Customers"}, Tree(form).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                Tree(form).SelectedNode = Tree(form).Nodes(0)
                Dim tables As String() = Nothing
                ' Edits the Orders source. Its record saver settings live in the rsRecordSaver
                ' user control.
                Gui.WithDialog(Of FlatFileChecker.FileForm)(Sub() Gui.Click(form, "mFileEdit"),
                    Sub(fileForm)
                        Dim saver As Object = Gui.Member(fileForm, "rsRecordSaver")
                        CType(Gui.Member(saver, "chkSaveValid"), CheckBox).Checked = True
                        CType(Gui.Member(saver, "rbDatabase"), RadioButton).Checked = True
                        ' The new-saver button must fit inside the control's client area.
                        Assert.True(CType(Gui.Member(saver, "btnNewRecordSaver"), Control).Right <= CType(saver, Control).ClientSize.Width)
                        Gui.WithDialog(Of FlatFileChecker.DbRecordSaverForm)(Sub() Gui.Click(saver, "btnNewRecordSaver"),
                            Sub(dialog)
                                CType(Gui.Member(dialog, "txtAlias"), TextBox).Text = "saver"
                                Choose(dialog, "cmbConnection", "shop")
                                Dim tableBox As ComboBox = CType(Gui.Member(dialog, "cmbTableName"), ComboBox)
                                ' The table names offered for the shop connection, checked after
                                ' the dialogs close.
                                tables = tableBox.Items.Cast(Of Object).Select(Function(t) t.ToString()).ToArray()
                                Choose(dialog, "cmbTableName", "valid_orders")
                                Dim grid As DataGridView = CType(Gui.Member(dialog, "grdMappings"), DataGridView)
                                ' The user steps into the grid's new row, which maps nothing yet, then picks a
                                ' field from the cell's list and ends the edit.
                                grid.CurrentCell = Nothing
                                ' CurrentCell is cleared first, so this assignment is a real move
                                ' into the new row.
                                grid.CurrentCell = grid.Rows(grid.NewRowIndex).Cells("colFileField")
                                Dim row As Integer = grid.CurrentCell.RowIndex
                                Dim ok As Button = CType(Gui.Member(dialog, "btnOK"), Button)
                                ' OK stays disabled while the new row maps no field, and picking
                                ' Qty from the cell's list enables it.
                                Assert.False(ok.Enabled)
                                grid.BeginEdit(False)
                                CType(grid.EditingControl, ComboBox).SelectedItem = "Qty"
                                grid.EndEdit()
                                Assert.True(ok.Enabled)
                                grid.Rows(row).Cells("colDatabaseField").Value = "qty"
                                grid.Rows(row).Cells("colFieldType").Value = "Integer"
                                Gui.Click(dialog, "btnOK")
                            End Sub)
                        ' The new saver has to be chosen in the combo before it is tied to the
                        ' source as its RecordSaver.
                        Choose(saver, "cmbDbRecordSavers", "saver")
                        Gui.Click(fileForm, "btnSave")
                    End Sub)
                Assert.Equal({"customers", "valid_orders"}, tables)
                Dim xml As String = Gui.Saved(form)
                Assert.Contains("<OleDbDataSource Alias=""Customers""", xml)
                Assert.Contains("RecordSaver=""saver""", xml)
                Assert.Contains("<DatabaseRecordSaver Name=""saver"" Connection=""shop"" Table=""valid_orders"">", xml)
                ' The saver is deleted from its own dialog, and leaves the list.
                Dim left As Integer = -1
                Gui.WithDialog(Of FlatFileChecker.FileForm)(Sub() Gui.Click(form, "mFileEdit"),
                    Sub(fileForm)
                        Dim saver As Object = Gui.Member(fileForm, "rsRecordSaver")
                        ' btnDelete removes the saver. If the dialog stays open, the WithDialog
                        ' timer closes it, and the saver combo is then empty.
                        Gui.WithDialog(Of FlatFileChecker.DbRecordSaverForm)(Sub() Gui.Click(saver, "btnEditMapping"), Sub(dialog) Gui.Click(dialog, "btnDelete"))
                        left = CType(Gui.Member(saver, "cmbDbRecordSavers"), ComboBox).Items.Count
                        fileForm.Close()
                    End Sub)
                Assert.Equal(0, left)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub CompareWhereCustomQueryAndEditedRules()
        Gui.Run(Sub()
            Dim folder As String = Gui.Folder("orders.xml", MainFormTests.Schema.Replace("<File ", "<Connection Name=""db"" ConnectionString=""Data Source=a.db""/><File "),
                                              "orders.csv", "Id,Qty" & vbLf & "1,2" & vbLf)
            Using form As FlatFileChecker.MainForm = Gui.Open(folder, "orders.xml")
                Dim rules As Object = Gui.SelectColumn(form, 0, 1)
                Gui.SelectRule(rules)
                ' Compares Qty with Id using greater-than; the saved Compare element lists the two
                ' fields in that order.
                Gui.WithDialog(Of FlatFileChecker.CompareRuleForm)(Sub() Gui.Click(rules, "CompareFieldsToolStripMenuItem"),
                    Sub(dialog)
                        Choose(dialog, "cmbFileAlias", "Orders")
                        Choose(dialog, "cmbColumn", "Qty")
                        Choose(dialog, "cmbFileAlias2", "Orders")
                        Choose(dialog, "cmbColumn2", "Id")
                        Choose(dialog, "cmbCondition", ">")
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                Gui.SelectRule(rules)
                Gui.WithDialog(Of FlatFileChecker.CustomQueryForm)(Sub() Gui.Click(rules, "menuContainerAddCustomQuery"),
                    Sub(dialog)
                        Choose(dialog, "cmbConnection", "db")
                        CType(Gui.Member(dialog, "txtFrom"), TextBox).Text = "quantities"
                        CType(Gui.Member(dialog, "rbExists"), RadioButton).Checked = True
                        CType(Gui.Member(dialog, "txtFieldName"), TextBox).Text = "qty"
                        CType(Gui.Member(dialog, "rbMap"), RadioButton).Checked = True
                        Choose(dialog, "cmbType", "Integer")
                        ' btnAdd puts the qty mapping into the query's field list before OK saves
                        ' the rule.
                        Gui.Click(dialog, "btnAdd")
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                ' The Value rule of the field gets a Where clause, then is edited by a double click.
                Gui.SelectRule(rules, 0)
                ' Index 0 is the Value rule. It gets a Where clause and then is edited to the
                ' value 3.
                Gui.Click(rules, "menuRulesAddWhere")
                Gui.SelectRule(rules, 0)
                ' The double-click handler is called with no sender or arguments, so it acts on
                ' the node selected just before.
                Gui.WithDialog(Of FlatFileChecker.ValueRuleForm)(Sub() Gui.Call(rules, "treeChecks_NodeMouseDoubleClick", Nothing, Nothing),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "txtValue"), TextBox).Text = "3"
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                ' A compare rule on a field that is being created.
                Tree(form).SelectedNode = Tree(form).Nodes(0)
                Gui.WithDialog(Of FlatFileChecker.ColumnForm)(Sub() Gui.Click(form, "mFilesAddFieldDefault"),
                    Sub(columnForm)
                        CType(Gui.Member(columnForm, "txtName"), TextBox).Text = "Extra"
                        ' The column dialog has its own rules tree. A compare rule added there
                        ' takes the new field Extra as its first column.
                        Dim newRules As Object = Gui.Member(columnForm, "RulesTreeControl")
                        Gui.SelectRule(newRules)
                        Gui.WithDialog(Of FlatFileChecker.CompareRuleForm)(Sub() Gui.Click(newRules, "CompareFieldsToolStripMenuItem"),
                            Sub(dialog)
                                Choose(dialog, "cmbFileAlias2", "Orders")
                                Choose(dialog, "cmbColumn2", "Qty")
                                Choose(dialog, "cmbCondition", "<")
                                Gui.Click(dialog, "btnOK")
                            End Sub)
                        Gui.Click(columnForm, "btnOK")
                    End Sub)
                Dim xml As String = Gui.Saved(form)
                Assert.Contains("<Compare Condition=""&lt;"" NullsEqual=""False""><Column Name=""Extra"" /><Column Name=""Qty"" /></Compare>", xml)
                Assert.Contains("<Compare Condition=""&gt;"" NullsEqual=""False""><Column Name=""Qty"" /><Column Name=""Id"" /></Compare>", xml)
                Assert.Contains("<Query Connection=""db"" Exists=""True""><From>quantities</From><WhereFields><MapField Name=""qty"" Type=""Integer"" /></WhereFields></Query>", xml)
                Assert.Contains("<Value Condition=""&gt;"" Value=""3"" />", xml)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub FixedWidthSourceIsDefinedByItsFieldPositions()
        Gui.Run(Sub()
            Dim folder As String = Orders()
            ' Field positions count from 1. With Code at 1 for 3 and Num at 4 for 2, the line
            ' A0112 splits into A01 and 12, and B0205 into B02 and 05.
            File.WriteAllText(Path.Combine(folder, "fixed.txt"), "A0112" & vbLf & "B0205" & vbLf)
            ' A sample file with no lines yet is defined the same way.
            File.WriteAllText(Path.Combine(folder, "empty.txt"), "")
            Using form As FlatFileChecker.MainForm = Gui.Open(folder, "orders.xml")
                For Each sample As String In {"Fixed", "Empty"}
                    Gui.WithDialog(Of FlatFileChecker.FileForm)(Sub() Gui.Click(form, "mFileAdd"),
                        Sub(dialog)
                            CType(Gui.Member(dialog, "txtFile"), TextBox).Text = Path.Combine(folder, sample.ToLower() & ".txt")
                            CType(Gui.Member(dialog, "txtAlias"), TextBox).Text = sample
                            ' With column names not read from the file, the fields come only from
                            ' the define dialog, which lets the empty sample be defined the same
                            ' way.
                            CType(Gui.Member(dialog, "chkGetColumnNames"), CheckBox).Checked = False
                            CType(Gui.Member(dialog, "rbFixedPosition"), RadioButton).Checked = True
                            Gui.WithDialog(Of FlatFileChecker.DefineFixedWidthFileForm)(Sub() Gui.Click(dialog, "btnDefineFixedColumns"),
                                Sub(define)
                                    For Each field As String() In {New String() {"Code", "1", "3"}, New String() {"Num", "4", "2"}}
                                        CType(Gui.Member(define, "txtFieldName"), TextBox).Text = field(0)
                                        CType(Gui.Member(define, "txtFieldStartAt"), TextBox).Text = field(1)
                                        CType(Gui.Member(define, "txtFieldLength"), TextBox).Text = field(2)
                                        Gui.Click(define, "btnAddColumn")
                                    Next
                                    Gui.Click(define, "btnSave")
                                End Sub)
                            Gui.Click(dialog, "btnSave")
                        End Sub)
                Next
                Assert.Equal({"Code", "Num"}, Tree(form).Nodes(1).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                ' The empty sample ends up with the same two fields as the one with lines.
                Assert.Equal({"Code", "Num"}, Tree(form).Nodes(2).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                Assert.Contains("<Column Name=""Num"" StartAt=""4"" Length=""2"" />", Gui.Saved(form))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub TemplateQueryRuleTakesItsAttributeFromADatabaseList()
        Gui.Run(Sub()
            Dim folder As String = Orders()
            Dim db As String = Path.Combine(folder, "shop.db")
            Dim connection As New OleDbConnection("Data Source=" & db)
            connection.Open()
            ' Each kind has a code, which is stored, and a label, which is shown.
            For Each sql As String In {"CREATE TABLE kinds(code TEXT, label TEXT)", "INSERT INTO kinds VALUES ('A', 'Active'), ('R', 'Retired')"}
                Call New OleDbCommand(sql, connection).ExecuteNonQuery()
            Next
            connection.Close()
            ' The template's ByKind query has a Kind attribute chosen from a combo filled by the
            ' kinds table, and a Note attribute typed in a text box.
            File.WriteAllText(Path.Combine(folder, "templates.xml"), "<Templates><ByKind Name=""ByKind""><Messages><Exists>Product of this kind</Exists></Messages><Source><From>products</From><WhereFields>" &
                "<MapField Name=""qty"" Type=""Integer""/><ValueField Name=""kind"" Type=""VarChar"" Attribute=""Kind"">" &
                "<Control Type=""ComboBox"" Caption=""Kind""><Source><From>kinds</From><SelectFields><ValueField Name=""code""/><ValueField Name=""label""/></SelectFields></Source></Control>" &
                "</ValueField><ValueField Name=""note"" Type=""VarChar"" Attribute=""Note""><Control Type=""TextBox"" Caption=""Note""/></ValueField></WhereFields></Source></ByKind></Templates>")
            File.WriteAllText(Path.Combine(folder, "orders.xml"), MainFormTests.Schema.Replace("<File ",
                "<Connection Name=""db"" ConnectionString=""Data Source=" & db & """/><Template Name=""tpl"" Path=""" & Path.Combine(folder, "templates.xml") & """/><File "))
            Using form As FlatFileChecker.MainForm = Gui.Open(folder, "orders.xml")
                Dim rules As Object = Gui.SelectColumn(form, 0, 1)
                Gui.SelectRule(rules)
                Gui.WithDialog(Of FlatFileChecker.TemplateQueryForm)(Sub() Gui.Click(rules, "menuContainerAddTemplateQuery"),
                    Sub(dialog)
                        Choose(dialog, "cmbConnection", "db")
                        Choose(dialog, "cmbTemplate", "tpl")
                        Choose(dialog, "cmbQueryName", "ByKind")
                        Dim kinds As ComboBox = CType(CType(Gui.Member(dialog, "pnlAttributes"), Panel).Controls("Kind"), ComboBox)
                        ' The item is chosen by its shown label Retired, and the saved parameter
                        ' holds its code R.
                        kinds.SelectedItem = kinds.Items.Cast(Of Object).First(Function(i) i.ToString() = "Retired")
                        ' A field with no condition gets its operator and its value box.
                        Dim note As Control = CType(Gui.Member(dialog, "pnlAttributes"), Panel).Controls("Note")
                        note.Text = "x"
                        ' The operator combo for Note is found as the other ComboBox on the same
                        ' row, with the same Top, and set to =.
                        note.Parent.Controls.OfType(Of ComboBox).First(Function(c) c.Top = note.Top AndAlso c IsNot note).SelectedItem = "="
                        CType(Gui.Member(dialog, "rbExists"), RadioButton).Checked = True
                        Gui.Click(dialog, "btnSave")
                    End Sub)
                Dim xml As String = Gui.Saved(form)
                Assert.Contains("<Query Connection=""db"" Exists=""True"" Template=""tpl""><ByKind><Parameter Name=""Kind"" Value=""R""", xml)
                Assert.Contains("<Parameter Name=""Note"" Value=""x"" Condition=""="" />", xml)
                ' Opened again by a double click, the rule shows its template, query name and values.
                Dim shown As String = Nothing
                rules = Gui.SelectColumn(form, 0, 1)
                ' The template query was added after the field's existing rule, so it sits at
                ' index 1.
                Gui.SelectRule(rules, 1)
                Gui.WithDialog(Of FlatFileChecker.TemplateQueryForm)(Sub() Gui.Call(rules, "treeChecks_NodeMouseDoubleClick", Nothing, Nothing),
                    Sub(dialog)
                        Dim panel As Panel = CType(Gui.Member(dialog, "pnlAttributes"), Panel)
                        Dim note As Control = panel.Controls("Note")
                        shown = String.Join(",", CType(Gui.Member(dialog, "cmbTemplate"), ComboBox).Text, CType(Gui.Member(dialog, "cmbQueryName"), ComboBox).Text,
                                            panel.Controls("Kind").Text, note.Text, panel.Controls.OfType(Of ComboBox).First(Function(c) c.Top = note.Top AndAlso c IsNot note).Text)
                        dialog.Close()
                    End Sub)
                ' Template, query name, the Kind label, the Note value and its operator all come
                ' back when the rule is opened again.
                Assert.Equal("tpl,ByKind,Retired,x,=", shown)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub UniqueRuleGetsAMergeAction()
        Gui.Run(Sub()
            Using form As FlatFileChecker.MainForm = Gui.Open(Orders(), "orders.xml")
                ' Field 0 is Id. The Unique rule added at the root follows its existing rule at
                ' index 1, and the second Unique rule goes in at index 2.
                Dim rules As Object = Gui.SelectColumn(form, 0, 0)
                Gui.SelectRule(rules)
                Gui.Click(rules, "menuContainerAddUnique")
                Gui.SelectRule(rules, 1)
                Gui.WithDialog(Of FlatFileChecker.UniqueRuleForm)(Sub() Gui.Call(rules, "treeChecks_NodeMouseDoubleClick", Nothing, Nothing),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "rbSingleColumn"), RadioButton).Checked = True
                        CType(Gui.Member(dialog, "cmbAction"), ComboBox).SelectedItem = "Merge"
                        Gui.WithDialog(Of FlatFileChecker.MergeActionForm)(Sub() Gui.Click(dialog, "btnActionDetails"),
                            Sub(merge)
                                Choose(merge, "cmbDestinationColumn", "Qty")
                                Choose(merge, "cmbSourceColumn", "Qty")
                                ' The merge concatenates Qty values joined with a semicolon.
                                CType(Gui.Member(merge, "txtJoinWith"), TextBox).Text = ";"
                                Gui.Click(merge, "btnOK")
                            End Sub)
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                ' A second unique rule on the combination of both columns, indexed on Qty.
                Gui.SelectRule(rules)
                Gui.Click(rules, "menuContainerAddUnique")
                Gui.SelectRule(rules, 2)
                Gui.WithDialog(Of FlatFileChecker.UniqueRuleForm)(Sub() Gui.Call(rules, "treeChecks_NodeMouseDoubleClick", Nothing, Nothing),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "rbMultiColumn"), RadioButton).Checked = True
                        For Each item As ListViewItem In CType(Gui.Member(dialog, "lstColumns"), ListView).Items
                            item.Checked = True
                        Next
                        ' Choosing Qty as the index column gives it Index="Hash" in the saved
                        ' Unique element.
                        Choose(dialog, "cmbIndexColumn", "Qty")
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                Dim xml As String = Gui.Saved(form)
                Assert.Contains("<Unique><Action><Merge><Concatenate><Column Name=""Qty"" /><SourceColumn Name=""Qty"" />", xml)
                Assert.Contains("<Unique><Column Name=""Id"" /><Column Name=""Qty"" Index=""Hash"" /></Unique>", xml)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub RunningChecksAreStopped()
        Gui.Run(Sub()
            Dim data As New Text.StringBuilder("Id,Qty" & vbLf)
            ' 20,000 rows make the run long enough to still be going when Stop is clicked.
            For i As Integer = 1 To 20000
                data.Append(i).Append(",1").Append(vbLf)
            Next
            Dim folder As String = Gui.Folder("orders.xml", MainFormTests.Schema, "orders.csv", data.ToString())
            Using form As FlatFileChecker.MainForm = Gui.Open(folder, "orders.xml")
                Gui.Click(form, "btnRunChecks")
                Gui.Click(form, "btnStopCheck")
                Dim status As ToolStripItem = CType(Gui.Member(form, "lblStatus"), ToolStripItem)
                Dim until As Date = Now.AddSeconds(60)
                ' Pumps messages while the status still reads PROCESSING:, for at most 60 seconds.
                While status.Text = "PROCESSING:" AndAlso Now < until
                    Application.DoEvents()
                End While
                ' A stopped run ends in the ERRORED state, with the stop reported in the error
                ' text.
                Assert.Equal("ERRORED", status.Text)
                Assert.Contains("interupted", CType(Gui.Member(form, "txtErrMessage"), TextBox).Text)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub SchemaIsSavedUnderANewNameAndOpenedFromTheOpenDialog()
        Gui.Run(Sub()
            Dim folder As String = Orders()
            Dim copy As String = Path.Combine(folder, "copy.xml")
            Using form As FlatFileChecker.MainForm = Gui.Open(folder, "orders.xml")
                ' Save As goes through the system file dialog, which FileDialog fills with the new
                ' path.
                Gui.WithDialog(Of Form)(Sub() Gui.Click(form, "SaveAsToolStripMenuItem"), Sub(dialog) FileDialog(dialog, copy))
                Assert.True(File.Exists(copy))
                ' A save that fails leaves the change unsaved, and Yes to saving it on close keeps the schema open.
                Dim rules As Object = Gui.SelectColumn(form, 0, 0)
                Gui.SelectRule(rules)
                Gui.Click(rules, "menuContainerAddRequired")
                ' A 300-character file name is longer than the usual 255-character limit on names,
                ' so the save fails.
                Dim tooLong As String = Path.Combine(folder, New String("x"c, 300) & ".xml")
                Gui.WithDialog(Of Form)(Sub() Gui.Click(form, "SaveAsToolStripMenuItem"), Sub(dialog) FileDialog(dialog, tooLong))
                Assert.True(CType(Gui.Member(form, "btnSave"), ToolStripItem).Enabled)
                ' Yes saves again to the long path, which fails, so the schema stays open with
                ' that path and its unsaved change.
                Gui.Answer("Yes", Sub() Gui.Click(form, "CloseToolStripMenuItem"))
                Assert.Equal(tooLong, Gui.Schema(form).SchemaPath)
                ' No closes the schema without saving.
                Gui.Answer("No", Sub() Gui.Click(form, "CloseToolStripMenuItem"))
                Gui.WithDialog(Of Form)(Sub() Gui.Click(form, "OpenDefinitionToolStripMenuItem"), Sub(dialog) FileDialog(dialog, copy))
                Assert.Equal("Orders", Tree(form).Nodes(0).Text)
                Assert.Equal(copy, Gui.Schema(form).SchemaPath)
                ' No to saving a change and a cancelled Open dialog leave a new schema, as Close does.
                Gui.SelectRule(Gui.SelectColumn(form, 0, 0))
                Gui.Click(rules, "menuContainerAddRequired")
                ' The outer WithDialog waits for a form declared in CommonDialog, the Open dialog,
                ' and cancels it. Inside, Gui.Answer clicks No on the save prompt that comes
                ' first.
                Gui.WithDialog(Of Form)(Sub() Gui.Answer("No", Sub() Gui.Click(form, "OpenDefinitionToolStripMenuItem")), Sub(dialog) dialog.CancelButton.PerformClick(), GetType(CommonDialog))
                Assert.Equal("New Schema", Gui.Schema(form).Name)
                Assert.Equal(0, Tree(form).Nodes.Count)
                ' So do No and a file that fails to open.
                Gui.Drop(form, copy)
                Gui.SelectRule(Gui.SelectColumn(form, 0, 0))
                Gui.Click(rules, "menuContainerAddRequired")
                ' An unterminated root element, so opening it fails after No has discarded the
                ' change.
                File.WriteAllText(Path.Combine(folder, "broken.xml"), "<ValidationSchema>")
                Gui.Answer("No", Sub() Gui.Drop(form, Path.Combine(folder, "broken.xml")))
                Assert.Equal("New Schema", Gui.Schema(form).Name)
            End Using
        End Sub)
    End Sub

    ''' <summary>Types a file name into the file dialog and accepts it.</summary>
    Private Shared Sub FileDialog(ByVal dialog As Form, ByVal file As String)
        ' The file name box is taken to be the visible ComboBox with an editable text part
        ' (DropDown style), searched through every nested control.
        Dim name As Control = AllControls(dialog).First(Function(c) TypeOf c Is ComboBox AndAlso c.Visible AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)
        name.Text = file
        dialog.AcceptButton.PerformClick()
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        ' Depth first: each control comes before its descendants.
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    <Fact>
    Public Sub RuleIsDraggedIntoAGroup()
        Gui.Run(Sub()
            Using form As FlatFileChecker.MainForm = Gui.Open(Orders(), "orders.xml")
                Dim rules As Object = Gui.SelectColumn(form, 0, 1)
                Gui.SelectRule(rules)
                Gui.Click(rules, "ORToolStripMenuItem")
                Dim tree As TreeView = CType(Gui.Member(rules, "treeChecks"), TreeView)
                ' The tree is expanded and laid out so that the group node has real Bounds for the
                ' drop point.
                tree.ExpandAll()
                Application.DoEvents()
                ' The nodes are found by the type of their check rather than by position.
                Dim rule As TreeNode = tree.Nodes(0).Nodes.Cast(Of FlatFileChecker.RuleTreeNode).First(Function(n) TypeOf n.Check Is FlatFileLibrary.ValueCompareChecker)
                Dim group As TreeNode = tree.Nodes(0).Nodes.Cast(Of FlatFileChecker.RuleTreeNode).First(Function(n) TypeOf n.Check Is FlatFileLibrary.OrChecksCollection)
                ' Two pixels inside the group's bounds, converted to screen coordinates because
                ' DragEventArgs carries screen coordinates.
                Dim target As Drawing.Point = tree.PointToScreen(New Drawing.Point(group.Bounds.X + 2, group.Bounds.Y + 2))
                Gui.Call(rules, "treeChecks_DragDrop", tree, New DragEventArgs(New DataObject(rule), 0, target.X, target.Y, DragDropEffects.Move, DragDropEffects.Move))
                ' The Value rule has moved into the OR group.
                Assert.Contains("<Column Name=""Qty""><Or><Value Column=""Qty"" Condition=""&gt;"" Value=""0"" /></Or></Column>", Gui.Saved(form))
            End Using
        End Sub)
    End Sub

End Class
