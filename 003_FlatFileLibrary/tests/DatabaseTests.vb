Imports System.IO
Imports Xunit

''' <summary>
''' Database jobs on a SQLite file, through the OLE DB stand-in as the library reaches it.
''' </summary>
Public Class DatabaseTests

    ''' <summary>
    ''' Creates test.db in the run's folder, fills the tables the rules below read and returns the
    ''' Connection element they all name as db. customers holds C1, C2 with a blank name, and X3;
    ''' banned holds bad; products has p1 and bad active and p2 inactive; valid_orders starts empty
    ''' for the record saver.
    ''' </summary>
    Private Shared Function Database(ByVal run As SchemaRun) As String
        Dim file As String = Path.Combine(run.Folder, "test.db")
        Dim connection As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & file)
        connection.Open()
        For Each sql As String In {"CREATE TABLE dual(x TEXT)", "INSERT INTO dual VALUES ('x')",
                                   "CREATE TABLE customers(code TEXT, name TEXT)", "INSERT INTO customers VALUES ('C1','Ann'), ('C2',''), ('X3','Bob')",
                                   "CREATE TABLE banned(product TEXT)", "INSERT INTO banned VALUES ('bad')",
                                   "CREATE TABLE products(product TEXT, active INTEGER)", "INSERT INTO products VALUES ('p1',1), ('p2',0), ('bad',1)",
                                   "CREATE TABLE valid_orders(cust TEXT, product TEXT)"}
            ' Call is needed because a Visual Basic statement cannot begin with New. The
            ' statements run in list order, so each table exists before its INSERT.
            Call New OleDbCommand(sql, connection).ExecuteNonQuery()
        Next
        connection.Close()
        Return "<Connection Name=""db"" ConnectionString=""Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & file & """/>"
    End Function

    ''' <summary>
    ''' Writes a schema of the db connection, then any extra elements from more, then the orders
    ''' file with the given Columns content and extra attributes. It then writes orders.csv and runs
    ''' the checks. Each data row trips a different lookup: ZZ is no customer, p2 is inactive and
    ''' bad is banned.
    ''' </summary>
    Private Shared Function Orders(ByVal run As SchemaRun, ByVal columns As String, Optional ByVal more As String = "", Optional ByVal attributes As String = "") As SchemaRun
        File.WriteAllText(Path.Combine(run.Folder, "schema.xml"), SchemaRun.Xml(Database(run) & more &
            "<File Alias=""O"" Name=""orders.csv"" HasHeader=""True"" Delimiter="","" " & attributes & "><Columns>" & columns & "</Columns></File>"))
        File.WriteAllText(Path.Combine(run.Folder, "orders.csv"), "Cust,Product" & vbLf & "C1,p1" & vbLf & "ZZ,p2" & vbLf & "C2,bad" & vbLf)
        Return run.Run()
    End Function

    <Fact>
    Public Sub DatabaseTableIsValidatedWithItsRules()
        Dim run As New SchemaRun()
        File.WriteAllText(Path.Combine(run.Folder, "schema.xml"), SchemaRun.Xml(Database(run) &
            "<OleDbDataSource Alias=""Cust"" Connection=""db"" Table=""customers""><Columns>" &
            "<Column Name=""code""><Value Column=""code"" Condition=""LIKE"" Value=""C*""/></Column><Column Name=""name""><Required/></Column>" &
            "</Columns></OleDbDataSource>"))
        ' Worked through customers: code LIKE C* passes C1 and C2 and rejects X3. name Required
        ' rejects only C2's blank name, which shows as Cust.name= with nothing after the sign.
        Assert.Equal({"Cust.code=X3", "Cust.name="}, run.Run().Errors.OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub ExistsNotExistsAndRowCountQueriesMarkTheRightRows()
        Dim run As SchemaRun = Orders(New SchemaRun(),
            "<Column Name=""Cust""><Query Connection=""db"" Exists=""True""><From>customers</From><WhereFields><MapField Name=""code"" Type=""VarChar""/></WhereFields></Query></Column>" &
            "<Column Name=""Product""><Query Connection=""db"" Exists=""False""><From>banned</From><WhereFields><MapField Name=""product"" Type=""VarChar""/></WhereFields></Query>" &
            "<Query Connection=""db"" RowCount=""1"" Condition=""=""><From>products</From><WhereFields><MapField Name=""product"" Type=""VarChar""/>" &
            "<ValueField Name=""active"" Type=""Integer"" Condition=""="" Value=""1""/></WhereFields></Query></Column>")
        ' Row by row, ZZ fails the Exists=True lookup in customers. bad is found in banned, so
        ' Exists=False rejects it. p2 has no products row with active 1, so its count is 0, not 1.
        ' p1 and bad each count 1 and pass.
        Assert.Equal({"O.Cust=ZZ", "O.Product=bad", "O.Product=p2"}, run.Errors.OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub TemplateQueryRunsFromItsFile()
        Dim run As New SchemaRun("templates.xml", "<Templates><ActiveProduct Name=""ActiveProduct""><Source><From>products</From><WhereFields>" &
            "<MapField Name=""product"" Type=""VarChar""/><ValueField Name=""active"" Type=""Integer"" Value=""1"" Condition=""=""/></WhereFields></Source></ActiveProduct></Templates>")
        ' The Template element maps tpl to templates.xml, and the empty ActiveProduct element
        ' takes its From and WhereFields from there. Cust has no rule, so ZZ passes and only
        ' inactive p2 fails.
        Orders(run, "<Column Name=""Cust""/><Column Name=""Product""><Query Connection=""db"" Template=""tpl"" Exists=""True""><ActiveProduct/></Query></Column>",
               "<Template Name=""tpl"" Path=""" & Path.Combine(run.Folder, "templates.xml") & """/>")
        Assert.Equal({"O.Product=p2"}, run.Errors)
    End Sub

    <Fact>
    Public Sub QueryRulesAskOnceARowAndATemplateParameterTakesItsTemplateField()
        ' Here active has no fixed value: Attribute=State ties it to the Parameter named State on
        ' each use, so one template serves both the = 1 and the REGEXP ^1$ rules.
        Dim run As New SchemaRun("templates.xml", "<Templates><ActiveProduct Name=""ActiveProduct""><Messages><Exists>Active product</Exists></Messages><Source><From>products</From><WhereFields>" &
            "<ValueField Name=""active"" Type=""Integer"" Attribute=""State""/><MapField Name=""product"" Type=""VarChar""/></WhereFields></Source></ActiveProduct></Templates>")
        Orders(run, "<Column Name=""Cust""><Query Connection=""db"" Exists=""True""><From>customers</From><WhereFields><MapField Name=""code"" Type=""VarChar""/></WhereFields></Query></Column>" &
               "<Column Name=""Product""><Query Connection=""db"" Template=""tpl"" Exists=""True""><ActiveProduct><Parameter Name=""State"" Condition=""="" Value=""1""/></ActiveProduct></Query>" &
               "<Query Connection=""db"" Template=""tpl"" Exists=""True""><ActiveProduct><Parameter Name=""State"" Condition=""REGEXP"" Value=""^1$""/></ActiveProduct></Query></Column>",
               "<Template Name=""tpl"" Path=""" & Path.Combine(run.Folder, "templates.xml") & """/>")
        Assert.Equal({"O.Cust=ZZ", "O.Product=p2"}, run.Errors.OrderBy(Function(s) s))
        ' Row 2, ZZ/p2, gives two errors. The Cust error carries the plain query's default
        ' message. The Product error carries both template checks, each the template's Exists text
        ' followed by its parameter and value.
        Assert.Equal({"Query rule.", "Active product(State=1)", "Active product(State=^1$)"}, run.Schema.DataSources.First().Errors.SelectMany(Function(e) e.Checks).Select(Function(c) c.ErrorMessage))
    End Sub

    <Fact>
    Public Sub DatabaseRecordSaverWritesTheValidRows()
        Dim run As SchemaRun = Orders(New SchemaRun(),
            "<Column Name=""Cust""><Value Column=""Cust"" Condition=""LIKE"" Value=""C*""><Action><Delete/></Action></Value></Column><Column Name=""Product""/>",
            "<RecordSavers><DatabaseRecordSaver Name=""saver"" Connection=""db"" Table=""valid_orders""><Map>" &
            "<Field DbColumn=""cust"" Column=""Cust"" OleDbType=""VarChar""/><Field DbColumn=""product"" Column=""Product"" OleDbType=""VarChar""/></Map></DatabaseRecordSaver></RecordSavers>",
            "RecordSaver=""saver""")
        ' Reads back through the library's own db connection, so the rows seen are the ones the
        ' saver put in the file.
        Dim connection As OleDbConnection = run.Schema.Connections.Connection("db").InnerConnection
        connection.Open()
        ' || is SQLite's string concatenation, and ordering by cust fixes the list order.
        Dim reader As OleDbDataReader = New OleDbCommand("SELECT cust || '/' || product FROM valid_orders ORDER BY cust", connection).ExecuteReader()
        Dim rows As New List(Of String)
        While reader.Read()
            rows.Add(reader.GetString(0))
        End While
        reader.Close()
        connection.Close()
        ' The ZZ row fails LIKE C* and is not written; C2/bad is written because no rule here
        ' looks at Product.
        Assert.Equal({"C1/p1", "C2/bad"}, rows)
    End Sub

End Class
