Imports System.IO
Imports Xunit

''' <summary>
''' The dialogs that MainForm opens from its menus, each driven as a user would, its changes read
''' back from the saved schema.
''' </summary>
Public Class DialogTests

    Private Shared Function Folder() As String
        ' Adds a connection named db to the shared schema, plus a Query rule on Id that uses it.
        ' Because db is in use, the connections test can expect removing it to fail.
        Return Gui.Folder("schema.xml", MainFormTests.Schema.Replace("<File ", "<Connection Name=""db"" ConnectionString=""Data Source=a.db""/><File ").Replace(
            "<Column Name=""Id""><Required/></Column>",
            "<Column Name=""Id""><Required/><Query Connection=""db"" Exists=""True""><From>ids</From><WhereFields><MapField Name=""id"" Type=""VarChar""/></WhereFields></Query></Column>"),
            "orders.csv", "Id,Qty" & vbLf & "1,2" & vbLf)
    End Function

    <Fact>
    Public Sub AboutShowsTheProgramAndItsVersion()
        ' Gui.Run runs the steps on the thread of the forms' message loop and rethrows any failure
        ' on the test's thread.
        Gui.Run(Sub()
            Using form As FlatFileChecker.MainForm = Gui.Main()
                Dim title As String = Nothing, version As String = Nothing
                ' The About form is found by WithDialog, which only picks a visible modal form, so
                ' the menu shows it with ShowDialog.
                Gui.WithDialog(Of FlatFileChecker.FormAbout)(Sub() Gui.Click(form, "AboutToolStripMenuItem"),
                    Sub(about)
                        title = CType(Gui.Member(about, "lblTitle"), Label).Text
                        version = CType(Gui.Member(about, "lblVersion"), Label).Text
                        about.Close()
                    End Sub)
                Assert.Equal("Flat File Checker", title)
                ' Both texts come from the program's assembly information, read in FormAbout's
                ' Load handler.
                Assert.Equal("Version 1.0.0.0", version)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub ConnectionsAreAddedChangedAndRemovedUnlessInUse()
        Gui.Run(Sub()
            Using form As FlatFileChecker.MainForm = Gui.Open(Folder())
                ' The connections dialog is looked up among the open forms instead of through
                ' WithDialog, because the menu shows it modeless and the click returns at once.
                Gui.Click(form, "menuConnections")
                Dim dialog As FlatFileChecker.ConnectionsForm = Gui.OpenForm(Of FlatFileChecker.ConnectionsForm)()
                Dim list As ListBox = CType(Gui.Member(dialog, "lstConnections"), ListBox)
                CType(Gui.Member(dialog, "txtName"), TextBox).Text = "shop"
                CType(Gui.Member(dialog, "txtConnectionString"), TextBox).Text = "Data Source=shop.db"
                Gui.Click(dialog, "btnAdd")
                CType(Gui.Member(dialog, "txtConnectionString"), TextBox).Text = "Data Source=shop2.db"
                ' btnAdd left the new connection selected, so btnChange replaces the string of
                ' shop, not of db.
                Gui.Click(dialog, "btnChange")
                list.SelectedIndex = 0
                ' Index 0 is expected to be db, which the Query rule uses, so the removal must set
                ' an error on the list.
                Gui.Click(dialog, "btnRemove")
                Assert.NotEmpty(CType(Gui.Member(dialog, "errProvider"), ErrorProvider).GetError(list))
                Gui.Click(dialog, "btnClose")
                Assert.False(dialog.Visible)
                ' SaveEnabled also saves the schema, and Saved below then reads that file back.
                Assert.True(Gui.SaveEnabled(form))
                Dim xml As String = Gui.Saved(form)
                Assert.Contains("<Connection Name=""db"" ConnectionString=""Data Source=a.db""", xml)
                ' db keeps its original string, and shop carries the changed one.
                Assert.Contains("<Connection Name=""shop"" ConnectionString=""Data Source=shop2.db""", xml)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub TemplatesAreAddedAndRemoved()
        Gui.Run(Sub()
            Using form As FlatFileChecker.MainForm = Gui.Open(Folder())
                Gui.Click(form, "menuTemplateFiles")
                Dim dialog As FlatFileChecker.TemplatesForm = Gui.OpenForm(Of FlatFileChecker.TemplatesForm)()
                ' Adds two templates. Removing index 0 afterwards takes out first, so only second
                ' remains in the saved schema.
                For Each name As String In {"first", "second"}
                    CType(Gui.Member(dialog, "txtName"), TextBox).Text = name
                    CType(Gui.Member(dialog, "txtPath"), TextBox).Text = name & ".xml"
                    Gui.Click(dialog, "btnAdd")
                Next
                CType(Gui.Member(dialog, "lstTemplates"), ListBox).SelectedIndex = 0
                Gui.Click(dialog, "btnRemove")
                Gui.Click(dialog, "btnClose")
                Assert.False(dialog.Visible)
                Assert.True(Gui.SaveEnabled(form))
                Dim xml As String = Gui.Saved(form)
                Assert.Contains("<Template Name=""second"" Path=""second.xml""", xml)
                Assert.DoesNotContain("first.xml", xml)
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub ExpressionRuleIsAddedToAField()
        Gui.Run(Sub()
            Using form As FlatFileChecker.MainForm = Gui.Open(Folder())
                ' Selects the second field of the first source. SelectRule with no path then
                ' selects the root of its rules tree, so the new rule goes in at the top level.
                Dim rules As Object = Gui.SelectColumn(form, 0, 1)
                Gui.SelectRule(rules)
                Gui.WithDialog(Of FlatFileChecker.ExpressionRuleForm)(Sub() Gui.Click(rules, "VBExpressionToolStripMenuItem"),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "txtExpression"), TextBox).Text = "CInt(Field(""Qty"")) * 2"
                        CType(Gui.Member(dialog, "cmbCondition"), ComboBox).SelectedItem = "<"
                        CType(Gui.Member(dialog, "txtValue"), TextBox).Text = "10"
                        CType(Gui.Member(dialog, "cmbType"), ComboBox).SelectedItem = "Number"
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                ' Quotes and the less-than sign appear escaped as XML entities in the saved
                ' attributes.
                Assert.Contains("<Expression VB=""CInt(Field(&quot;Qty&quot;)) * 2"" Condition=""&lt;"" Value=""10"" Type=""Number"" />", Gui.Saved(form))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub RowActionIsChosenForARule()
        Gui.Run(Sub()
            Using form As FlatFileChecker.MainForm = Gui.Open(Folder())
                Dim rules As Object = Gui.SelectColumn(form, 0, 1)
                ' Path 0 selects the first rule under the root, and the action is attached to that
                ' rule.
                Gui.SelectRule(rules, 0)
                Gui.WithDialog(Of FlatFileChecker.FormAction)(Sub() Gui.Click(rules, "menuRulesActions"),
                    Sub(dialog)
                        CType(Gui.Member(dialog, "cmbAction"), ComboBox).SelectedItem = "Move"
                        CType(Gui.Member(dialog, "txtTarget"), TextBox).Text = "moved.csv"
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                Assert.Contains("<Action><Move Path=""moved.csv"" /></Action>", Gui.Saved(form))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub TransformationSettingsSetTheStyleSheet()
        Gui.Run(Sub()
            Using form As FlatFileChecker.MainForm = Gui.Open(Folder())
                Gui.WithDialog(Of FlatFileChecker.FormTransformationSettings)(Sub() Gui.Click(form, "btnTransformationSettings"),
                    Sub(dialog)
                        ' Checking rbtCustom enables txtCustomURI through its CheckedChanged
                        ' handler, as a user would need before typing.
                        CType(Gui.Member(dialog, "rbtCustom"), RadioButton).Checked = True
                        CType(Gui.Member(dialog, "txtCustomURI"), TextBox).Text = "my-style.xslt"
                        Gui.Click(dialog, "btnOK")
                    End Sub)
                ' The custom address is expected in the saved schema as an href in single quotes.
                Assert.Contains("href='my-style.xslt'", Gui.Saved(form))
            End Using
        End Sub)
    End Sub

End Class
