Imports Xunit

Public Class ExpressionTests

    ''' <summary>
    ''' Price times Qty is 20, 60 and 150 on the three rows, the numbers the tests below lean on.
    ''' </summary>
    Private Const Orders As String = "Id,Price,Qty" & vbLf & "1,10,2" & vbLf & "2,60,1" & vbLf & "3,30,5" & vbLf

    <Fact>
    Public Sub ErrorLogPathIsEvaluated()
        ' The attributes argument replaces both default log attributes, so ExecutionLog is given
        ' again. The bracketed part of ErrorLog is an expression. Qty < 5 fails only row 3.
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""Orders"" Name=""orders.csv"" HasHeader=""True"" Delimiter="",""><Columns>" &
            "<Column Name=""Qty""><Value Column=""Qty"" Condition=""&lt;"" Value=""5""/></Column></Columns></File>",
            "ErrorLog=""log-[Format(Now,'yyyy')].txt"" ExecutionLog=""execution.txt"""), "orders.csv", Orders)
        run.Run()
        ' The test expects the file name to carry the current year and the failed row to be
        ' written as Orders.Qty = 5.
        Assert.Contains("Orders.Qty = 5", run.Text("log-" & Now.Year & ".txt"))
    End Sub

    <Fact>
    Public Sub ValueRuleReadsAConstant()
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""Orders"" Name=""orders.csv"" HasHeader=""True"" Delimiter="",""><Columns>" &
            "<Column Name=""Price""><Value Column=""Price"" Condition=""&lt;="" Value=""[Constant(&quot;MaxPrice&quot;)]""/></Column></Columns></File>" &
            "<Constants><Constant Name=""MaxPrice"" Value=""50""/></Constants>"), "orders.csv", Orders)
        ' The Constant call reads the Constants entry, so the rule is Price <= 50 and only 60
        ' fails.
        Assert.Equal({"Orders.Price=60"}, run.Run().Errors)
    End Sub

    <Fact>
    Public Sub ExpressionRuleReadsFields()
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""Orders"" Name=""orders.csv"" HasHeader=""True"" Delimiter="",""><Columns>" &
            "<Column Name=""Price""/><Column Name=""Qty""><Expression VB=""Val(Format(CDbl(Field(&quot;Price&quot;)) * CInt(Field(&quot;Qty&quot;)), &quot;0&quot;))"" Condition=""&lt;"" Value=""100"" Type=""Number"" Format=""0""/></Column>" &
            "</Columns></File>"), "orders.csv", Orders)
        ' Totals 20, 60 and 150 are checked against < 100. Row 3 fails, and the error is filed
        ' under Qty with that column's value 5.
        Assert.Equal({"Orders.Qty=5"}, run.Run().Errors)
    End Sub

    <Fact>
    Public Sub ValueThatAnExpressionCannotConvertFailsItsRow()
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""Orders"" Name=""orders.csv"" HasHeader=""True"" Delimiter="",""><Columns>" &
            "<Column Name=""Price""><Expression VB=""CDbl(Field(&quot;Price&quot;))"" Condition=""&lt;"" Value=""50"" Type=""Number""/></Column><Column Name=""Qty""/></Columns>" &
            "<Expressions><Expression Name=""Total"" VB=""CDbl(Field(&quot;Qty&quot;)) * 2""><Value Column=""Total"" Condition=""&lt;"" Value=""9""/></Expression></Expressions></File>"),
            "orders.csv", "Id,Price,Qty" & vbLf & "1,x,2" & vbLf & "2,10,y" & vbLf & "3,60,5" & vbLf)
        ' On row 1, CDbl of x fails, giving Price=x. On row 2, Price 10 passes but Qty y fails
        ' Total, shown blank. On row 3, Price 60 is not < 50 and Total 10 is not < 9.
        Assert.Equal({"Orders.Price=60", "Orders.Price=x", "Orders.Total=", "Orders.Total=10"}, run.Run().Errors.OrderBy(Function(s) s))
    End Sub

End Class
