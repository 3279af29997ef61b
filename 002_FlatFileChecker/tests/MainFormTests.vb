Imports System.IO
Imports Xunit

Public Class MainFormTests

    ''' <summary>
    ''' A single Orders file whose Id column is Required and whose Qty column must be greater than
    ''' 0; HasHeader means the first CSV line names the columns.
    ''' </summary>
    Friend Const Schema As String = "<?xml version=""1.0""?>" & vbLf & "<?xml-stylesheet type='text/xsl' href='schema.xslt'?>" & vbLf &
        "<ValidationSchema Name=""Orders"" ErrorLog=""errors.txt"" ExecutionLog=""execution.txt"">" &
        "<File Alias=""Orders"" Name=""orders.csv"" HasHeader=""True"" Delimiter="",""><Columns>" &
        "<Column Name=""Id""><Required/></Column><Column Name=""Qty""><Value Column=""Qty"" Condition=""&gt;"" Value=""0""/></Column>" &
        "</Columns></File></ValidationSchema>"

    <Fact>
    Public Sub OpenedSchemaShowsItsFilesAndFields()
        Gui.Run(Sub()
            ' The data file is named orders.csv to match the File element's Name attribute, and
            ' its header Id,Qty matches the two declared columns.
            Dim folder As String = Gui.Folder("orders.xml", Schema, "orders.csv", "Id,Qty" & vbLf & "1,2" & vbLf)
            Using form As FlatFileChecker.MainForm = Gui.Main()
                Gui.Call(form, "OpenDefinition", Path.Combine(folder, "orders.xml"))
                Dim tree As TreeView = Gui.Find(Of TreeView)(form, "treeSourceDefinitions")
                ' The window title should begin with the schema's Name attribute, and the tree
                ' should show one node for the file's alias with the column names beneath it in
                ' schema order.
                Assert.StartsWith("Orders", form.Text)
                Assert.Equal({"Orders"}, tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                Assert.Equal({"Id", "Qty"}, tree.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            End Using
        End Sub)
    End Sub

End Class
