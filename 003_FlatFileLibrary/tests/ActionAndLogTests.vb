Imports System.IO
Imports Xunit

Public Class ActionAndLogTests

    <Fact>
    Public Sub RowActionsAndSaveToWriteTheirFiles()
        ' Traced per row of o.csv: row 2 has Qty 0 and is deleted; row 3 has Price 150, so it is
        ' copied as read (still green), and its Color, which is not in red,blue, is replaced by
        ' red in valid.csv; row 5 has Low 9 and is moved out; rows 3 and 4 share Id 3, so both are
        ' listed in dupes.csv with quoted values and the trailing 2, and both stay in valid.csv.
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""O"" Name=""o.csv"" HasHeader=""True"" Delimiter="","" SaveTo=""valid.csv""><Columns>" &
            "<Column Name=""Id""><Unique><Action><DupesReport Path=""dupes.csv""/></Action></Unique></Column>" &
            "<Column Name=""Qty""><Value Column=""Qty"" Condition=""&gt;"" Value=""0""><Action><Delete/></Action></Value></Column>" &
            "<Column Name=""Price""><Value Column=""Price"" Condition=""&lt;"" Value=""100""><Action><Copy Path=""copied.csv""/></Action></Value></Column>" &
            "<Column Name=""Color""><Value Column=""Color"" Condition=""IN"" Value=""red,blue""><Action><Replace Value=""red""/></Action></Value></Column>" &
            "<Column Name=""Low""><Value Column=""Low"" Condition=""&lt;"" Value=""5""><Action><Move Path=""moved.csv""/></Action></Value></Column>" &
            "</Columns></File>" &
            "<File Alias=""M"" Name=""m.csv"" HasHeader=""True"" Delimiter="","" SaveTo=""merged.csv""><Columns>" &
            "<Column Name=""Id""><Unique><Action><Merge><Concatenate Column=""Note""><SourceColumn Name=""Note""/>" &
            "<StartWith>(</StartWith><EndWith>)</EndWith><JoinWith>;</JoinWith></Concatenate></Merge></Action></Unique></Column>" &
            "<Column Name=""Note""/></Columns></File>"),
            "o.csv", "Id,Qty,Price,Color,Low" & vbLf & "1,2,10,red,1" & vbLf & "2,0,5,blue,1" & vbLf & "3,1,150,green,1" & vbLf & "3,9,90,blue,1" & vbLf & "4,1,20,red,9" & vbLf,
            "m.csv", "Id,Note" & vbLf & "1,a" & vbLf & "2,b" & vbLf & "1,c" & vbLf)
        run.Run()
        Assert.Equal("Id,Qty,Price,Color,Low" & vbLf & "1,2,10,red,1" & vbLf & "3,1,150,red,1" & vbLf & "3,9,90,blue,1" & vbLf, run.Text("valid.csv").Replace(vbCrLf, vbLf))
        Assert.Equal("Id,Qty,Price,Color,Low" & vbLf & "3,1,150,green,1" & vbLf, run.Text("copied.csv").Replace(vbCrLf, vbLf))
        Assert.Equal("Id,Qty,Price,Color,Low" & vbLf & "4,1,20,red,9" & vbLf, run.Text("moved.csv").Replace(vbCrLf, vbLf))
        Assert.Equal({"""Id"",""Qty"",""Price"",""Color"",""Low"", DupeID", """3"",""1"",""150"",""green"",""1"",2", """3"",""9"",""90"",""blue"",""1"",2"},
                     File.ReadAllLines(Path.Combine(run.Folder, "dupes.csv")))
        ' The two rows with Id 1 merge into one row whose Note joins a and c with ; between the
        ' StartWith and EndWith texts, and row 2 keeps its place after it.
        Assert.Equal("Id,Note" & vbLf & "1,(a;c )" & vbLf & "2,b" & vbLf, run.Text("merged.csv").Replace(vbCrLf, vbLf))
    End Sub

    <Fact>
    Public Sub DuplicatesAfterTheFirstAreActedOnAndMergedRowsLeaveTheValidFile()
        ' In u.csv only the repeats after the first A1 and the first B2 are deleted, which leaves
        ' A1, B2, C3; in m.csv the Id 1 rows merge their Notes as a;c, the first row's Q of 0
        ' fails the rule and is replaced by 1, and the second Id 1 row leaves the valid file.
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""U"" Name=""u.csv"" HasHeader=""True"" Delimiter="","" SaveTo=""u-valid.csv""><Columns>" &
            "<Column Name=""V""><Unique><Action><Delete/></Action></Unique></Column></Columns></File>" &
            "<File Alias=""M"" Name=""m.csv"" HasHeader=""True"" Delimiter="","" SaveTo=""m-valid.csv""><Columns>" &
            "<Column Name=""Id""><Unique><Action><Merge><Concatenate Column=""Note""><SourceColumn Name=""Note""/><JoinWith>;</JoinWith></Concatenate></Merge></Action></Unique></Column>" &
            "<Column Name=""Note""/><Column Name=""Q""><Value Column=""Q"" Condition=""&gt;"" Value=""0""><Action><Replace Value=""1""/></Action></Value></Column></Columns></File>" &
            "<File Alias=""N"" Name=""n.csv"" HasHeader=""True"" Delimiter="","" SaveTo=""n-valid.csv""><Columns><Column Name=""X""/></Columns></File>"),
            "u.csv", "V" & vbLf & "A1" & vbLf & "B2" & vbLf & "A1" & vbLf & "C3" & vbLf & "B2" & vbLf & "A1" & vbLf,
            "m.csv", "Id,Note,Q" & vbLf & "1,a,0" & vbLf & "2,b,5" & vbLf & "1,c,0" & vbLf,
            "n.csv", "X" & vbLf & "7" & vbLf)
        run.Run()
        Assert.Equal("V" & vbLf & "A1" & vbLf & "B2" & vbLf & "C3" & vbLf, run.Text("u-valid.csv").Replace(vbCrLf, vbLf))
        Assert.Equal("Id,Note,Q" & vbLf & "1,a;c,1" & vbLf & "2,b,5" & vbLf, run.Text("m-valid.csv").Replace(vbCrLf, vbLf))
        ' This comparison does no CRLF conversion, so a file with no rules must be written back
        ' with its LF line ends unchanged.
        Assert.Equal("X" & vbLf & "7" & vbLf, run.Text("n-valid.csv"))
    End Sub

    <Fact>
    Public Sub EditedRuleKeepsItsActionAndTheSavedSchemaItsName()
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""O"" Name=""o.csv"" HasHeader=""True"" Delimiter="",""><Comment>a &amp; b</Comment><Columns><Column Name=""Qty""><Comment>c &lt; d</Comment>" &
            "<Expression VB=""CInt(Field(&quot;Qty&quot;))"" Condition=""&gt;"" Value=""0"" Type=""Number""><Action><Move Path=""moved.csv""/></Action></Expression>" &
            "</Column></Columns></File>"))
        ' The Qty column's first check is the Expression rule that carries the Move action.
        Dim column As DataSources.DataColumn = run.Load().Schema.DataSources.First().Column("Qty")
        Dim rule As IDataRule = column.Checks.First()
        ' As the window program's expression form gives back the edited rule.
        column.ReplaceDataRule(rule, New VBExpressionChecker("CInt(Field(""Qty""))", EnumOperator.Greater, "1", rule.Parent, column))
        ' The saved node should carry the new Value 1 and Type String and still keep the old
        ' rule's Move action, and the root should keep the Name Test.
        Dim saved As String = run.Schema.GetNode().OuterXml
        Assert.Contains("<ValidationSchema Name=""Test""", saved)
        Assert.Contains("Value=""1"" Type=""String""><Action><Move Path=""moved.csv"" /></Action>", saved)
        ' Comments come back as the text they were.
        Assert.Contains("<Comment>a &amp; b</Comment>", saved)
        Assert.Contains("<Comment>c &lt; d</Comment>", saved)
    End Sub

    <Fact>
    Public Sub CorrectedErrorsOfTwoSourcesOnOneRowAreAllWrittenAndSkippedLinesStay()
        ' The rule string ends with </File>, so the same string closes both File elements.
        Dim rule As String = "<Columns><Column Name=""Qty""><Value Column=""Qty"" Condition=""&gt;"" Value=""0""/></Column></Columns></File>"
        ' a.csv starts with two lines that SkipRows=2 passes over before the Qty header; the
        ' failing values are 0 in a.csv and -1 in b.csv, each on data row 1.
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""A"" Name=""a.csv"" HasHeader=""True"" SkipRows=""2"" Delimiter="","">" & rule &
            "<File Alias=""B"" Name=""b.csv"" HasHeader=""True"" Delimiter="","">" & rule),
            "a.csv", "exported" & vbLf & "today" & vbLf & "Qty" & vbLf & "0" & vbLf & "5" & vbLf,
            "b.csv", "Qty" & vbLf & "-1" & vbLf & "6" & vbLf)
        run.Run()
        ' As the errors form corrects the value of each error, then applies the corrections.
        Dim corrections As New CorrectionCollection(run.Schema)
        For Each source As DataSources.DataSource In run.Schema.DataSources
            For Each dataError As DataSources.DataError In source.Errors
                ' Each correction sets 1 at the error's row and column and also receives the
                ' error's current value.
                corrections.AddCorrection(New UpdateRecordCorrection(dataError.Row, dataError.Column, "1", dataError.Value))
            Next
        Next
        corrections.Apply()
        ' Both files are rewritten in place, and a.csv keeps its two skipped lines above the
        ' header.
        Assert.Equal("exported" & vbLf & "today" & vbLf & "Qty" & vbLf & "1" & vbLf & "5" & vbLf, run.Text("a.csv").Replace(vbCrLf, vbLf))
        Assert.Equal("Qty" & vbLf & "1" & vbLf & "6" & vbLf, run.Text("b.csv").Replace(vbCrLf, vbLf))
    End Sub

    <Fact>
    Public Sub DataErrorLogIsHtmlOrTextByItsExtension()
        Dim rules As String = "<File Alias=""O"" Name=""o.csv"" HasHeader=""True"" Delimiter="",""><Columns>" &
            "<Column Name=""Qty""><Value Column=""Qty"" Condition=""&gt;"" Value=""0""/></Column></Columns></File>"
        Dim data As String = "Qty" & vbLf & "1" & vbLf & "-4" & vbLf
        ' Only the ErrorLog extension differs between the two runs: .htm gives an HTML table cell
        ' for -4, and .log gives a text line in the form Alias.Column = value.
        Dim html As New SchemaRun("schema.xml", SchemaRun.Xml(rules, "ErrorLog=""errors.htm"" ExecutionLog=""execution.htm"""), "o.csv", data)
        Assert.Contains("<td>-4</td>", html.Run().Text("errors.htm"))
        Dim text As New SchemaRun("schema.xml", SchemaRun.Xml(rules, "ErrorLog=""errors.log"" ExecutionLog=""execution.htm"""), "o.csv", data)
        Assert.Contains("O.Qty = -4", text.Run().Text("errors.log"))
    End Sub

    <Fact>
    Public Sub ExecutionErrorIsLoggedAndEndsTheRun()
        ' missing.csv is never written to the folder, so the run fails, Result is False, and the
        ' message naming the file is also written to execution.txt.
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""O"" Name=""missing.csv"" HasHeader=""True"" Delimiter="",""><Columns><Column Name=""Qty""/></Columns></File>",
            "ErrorLog=""errors.htm"" ExecutionLog=""execution.txt"""))
        run.Run()
        Assert.False(run.Result)
        Assert.Contains("missing.csv", run.Schema.ExecutionErrorText)
        Assert.Contains(run.Schema.ExecutionErrorText, run.Text("execution.txt"))
    End Sub

    <Fact>
    Public Sub SchemaMistakesAndFailingRunsOnOtherThreadsEndAsExecutionErrors()
        Dim file As String = "<File Alias=""O"" Name=""o.csv"" HasHeader=""True"" Delimiter="",""><Columns><Column Name=""Qty""/></Columns></File>"
        ' constant.xml names its ExecutionLog through an undefined constant, and
        ' EvaluationFunctions.Constant throws for an unknown name; thesaurus.xml points a synonym
        ' at none.txt, which is not among the files given. Both runs must fail.
        Dim run As New SchemaRun("constant.xml", SchemaRun.Xml(file, "ErrorLog=""errors.txt"" ExecutionLog=""[Constant(&quot;Missing&quot;)].txt"""),
            "thesaurus.xml", SchemaRun.Xml(file & "<Synonyms><Synonym Name=""colors"" File=""none.txt"" Delimiter="",""/></Synonyms>"), "o.csv", "Qty" & vbLf & "1" & vbLf)
        Assert.False(run.Run("constant.xml").Result)
        run.Schema = Nothing
        Assert.False(run.Run("thesaurus.xml").Result)
        Assert.NotEmpty(run.Schema.ExecutionErrorText)
        ' The window program runs each check on a thread of its own: every failing run writes the log.
        Dim failure As Exception = Nothing
        ' The RunChecks overload that takes a wait handle is a non-public instance method, so it
        ' is called by reflection on a fresh thread, twice. Join makes the two runs happen one
        ' after the other, and any exception (which reflection would wrap in
        ' TargetInvocationException) is kept so the test can require that none escaped.
        For i As Integer = 1 To 2
            Dim worker As New Threading.Thread(Sub()
                                                   Try
                                                       run.Schema.GetType().GetMethod("RunChecks", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(run.Schema, {New Threading.AutoResetEvent(False)})
                                                   Catch ex As Exception
                                                       failure = ex
                                                   End Try
                                               End Sub)
            worker.Start()
            worker.Join()
        Next
        Assert.Null(failure)
    End Sub

    <Fact>
    Public Sub SynonymsAndConstantsInPaths()
        ' SaveTo resolves the Tag constant to t1, which gives valid-t1.csv. Synonym should map
        ' each word of a colors.txt line to that line's first word: red and crimson give red and
        ' pass, while navy gives blue and is the only error.
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""O"" Name=""o.csv"" HasHeader=""True"" Delimiter="","" SaveTo=""valid-[Constant(&quot;Tag&quot;)].csv""><Columns>" &
            "<Column Name=""Color""><Expression VB=""Synonym(&quot;colors&quot;, Field(&quot;Color&quot;))"" Condition=""="" Value=""red""/></Column>" &
            "</Columns></File><Constants><Constant Name=""Tag"" Value=""t1""/></Constants>" &
            "<Synonyms><Synonym Name=""colors"" File=""colors.txt"" Delimiter="",""/></Synonyms>"),
            "o.csv", "Color" & vbLf & "red" & vbLf & "crimson" & vbLf & "navy" & vbLf, "colors.txt", "red,crimson,scarlet" & vbLf & "blue,navy" & vbLf)
        Assert.Equal({"O.Color=navy"}, run.Run().Errors)
        Assert.True(File.Exists(Path.Combine(run.Folder, "valid-t1.csv")))
    End Sub

    <Fact>
    Public Sub SettingTheReturnedHandleStopsTheChecks()
        ' 20000 distinct Qty values under a Unique rule give the checks enough work that setting
        ' the handle at once stops them before they finish.
        Dim data As New Text.StringBuilder("Qty" & vbLf)
        For i As Integer = 1 To 20000
            data.Append(i).Append(vbLf)
        Next
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""O"" Name=""o.csv"" HasHeader=""True"" Delimiter="",""><Columns><Column Name=""Qty""><Unique/></Column></Columns></File>"),
            "o.csv", data.ToString())
        run.Load()
        Dim done As New Threading.ManualResetEvent(False)
        ' Validated should be raised even for a stopped run; the test waits up to 60 seconds for
        ' it, then looks for interupted in the execution error text.
        AddHandler run.Schema.Validated, Sub(sender, e) done.Set()
        ' The parameterless RunChecks returns a handle, and setting it right away asks the running
        ' checks to stop.
        run.Schema.RunChecks().Set()
        Assert.True(done.WaitOne(60000))
        Assert.Contains("interupted", run.Schema.ExecutionErrorText)
    End Sub

End Class
