Imports Xunit

''' <summary>
''' Each rule kind through a schema, as FlatFileSchema.RunChecks runs it for both programs.
''' </summary>
Public Class RuleTests

    Private Shared Function FileXml(ByVal columns As String, Optional ByVal more As String = "") As String
        ' Every test here reads t.csv under alias T, with a header row, commas and double-quoted
        ' fields, so errors come back as T.Column=Value.
        Return SchemaRun.Xml("<File Alias=""T"" Name=""t.csv"" HasHeader=""True"" Delimiter="","" StringQualifier=""&quot;""><Columns>" & columns & "</Columns>" & more & "</File>")
    End Function

    Private Shared Function Check(ByVal columns As String, ByVal data As String, Optional ByVal more As String = "") As List(Of String)
        ' Each call writes into a new folder, so tests do not share files.
        Return New SchemaRun("schema.xml", FileXml(columns, more), "t.csv", data).Run().Errors
    End Function

    <Fact>
    Public Sub ValueOperatorsMarkTheRowsTheyReject()
        Dim columns As String =
            "<Column Name=""A""><Value Column=""A"" Condition=""="" Value=""1""/></Column>" &
            "<Column Name=""B""><Value Column=""B"" Condition=""!="" Value=""1""/></Column>" &
            "<Column Name=""C""><Value Column=""C"" Condition=""&gt;="" Value=""10""/></Column>" &
            "<Column Name=""D""><Value Column=""D"" Condition=""IN"" Value=""x,y""/></Column>" &
            "<Column Name=""E""><Value Column=""E"" Condition=""LIKE"" Value=""N*""/></Column>" &
            "<Column Name=""F""><Value Column=""F"" Condition=""REGEXP"" Value=""^[a-z]+@x\.com$""/></Column>" &
            "<Column Name=""G""><Value Column=""G"" Condition=""BETWEEN"" Value=""18,65""/></Column>" &
            "<Column Name=""H""><Value Column=""H"" Condition=""IS NULL"" Value=""""/></Column>" &
            "<Column Name=""I""><Value Column=""I"" Condition=""IS NOT NULL"" Value=""""/></Column>" &
            "<Column Name=""J"" Format=""yyyy-MM-dd""><Value Column=""J"" Condition=""&lt;"" Value=""2000-01-01""/></Column>" &
            "<Column Name=""K""><Length Column=""K"" Condition=""&lt;="" Value=""3""/></Column>" &
            "<Column Name=""M""><Value Column=""M"" Condition=""&gt;"" Value=""01\02\2000""/></Column>" &
            "<Column Name=""N""><Value Column=""N"" Condition=""IN"" Value=""01/02/2000,05/06/2000""/></Column>"
        Dim data As String = "A,B,C,D,E,F,G,H,I,J,K,M,N" & vbLf &
            "1,2,10,x,Nan,a@x.com,30,,v,1999-12-31,abc,02\02\2000,05/06/2000" & vbLf &
            "2,1,9,z,Bob,bad,70,h,,2000-01-02,abcd,31\01\2000,03/04/2000" & vbLf
        Assert.Equal({"T.A=2", "T.B=1", "T.C=9", "T.D=z", "T.E=Bob", "T.F=bad", "T.G=70", "T.H=h", "T.I=", "T.J=2000-01-02", "T.K=abcd", "T.M=31\01\2000", "T.N=03/04/2000"},
                     Check(columns, data).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub RequiredEmptyCompareAndUniqueRules()
        Dim columns As String =
            "<Column Name=""Id""><Unique/></Column>" &
            "<Column Name=""Name""><Required/></Column>" &
            "<Column Name=""Note""><Empty/></Column>" &
            "<Column Name=""Low""><Compare Column=""High"" Condition=""&lt;""/></Column><Column Name=""High""/>" &
            "<Column Name=""Part""><Unique><Column Name=""Part""/><Column Name=""Site""/></Unique></Column><Column Name=""Site""/>" &
            "<Column Name=""Payer""><Compare Column=""Buyer"" Condition=""=""/></Column><Column Name=""Buyer""/>" &
            "<Column Name=""Mine""><Compare Condition=""="" NullsEqual=""True""><Column Name=""Mine""/><Column Name=""Theirs""/></Compare></Column><Column Name=""Theirs""/>"
        Dim data As String = "Id,Name,Note,Low,High,Part,Site,Payer,Buyer,Mine,Theirs" & vbLf &
            "1,Ann,n,1,2,p,s1,""Doe, J"",""Doe, J"",," & vbLf & "2,,n,5,3,p,s2,Roe,""Doe, J"",b,c" & vbLf & "2,Cy,,2,9,p,s1,Cy,Cy,a,a" & vbLf
        ' Id 2 repeats but is listed once, and Low 5 < High 3 fails. The quoted Doe, J keeps its
        ' comma, so row 1's Payer matches Buyer and row 2's Roe does not. Part with Site gives
        ' p/s1 twice, which is one error. Mine and Theirs, both blank on row 1, pass through
        ' NullsEqual, while b against c fails.
        Assert.Equal({"T.Id=2", "T.Low=5", "T.Mine=b", "T.Name=", "T.Note=", "T.Part=p", "T.Payer=Roe"}, Check(columns, data).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub BlankValuesAreJudgedAlikeOnEveryRowAmongManyRules()
        ' Seventeen rules in one source: twelve Required on Hi, with the Compare, Value and Unique rules.
        Dim columns As String = "<Column Name=""Hi"">" & String.Concat(Enumerable.Repeat("<Required/>", 12)) &
            "<Compare Column=""Lo"" Condition=""&gt;=""/></Column><Column Name=""Lo""/>" &
            "<Column Name=""N""><Value Column=""N"" Condition=""="" Value=""5""/><Unique/></Column>" &
            "<Column Name=""D"" Format=""yyyy-MM-dd""><Value Column=""D"" Condition=""!="" Value=""2020-01-01""/></Column>"
        Dim data As String = "Hi,Lo,N,D" & vbLf & "5,3,5,2020-01-01" & vbLf & "5,,," & vbLf & "2,4,4,2020-01-02" & vbLf & "7,1,," & vbLf
        ' Rows 2 and 4 are blank in Lo, N and D. Hi 5 against the blank Lo fails >= on row 2,
        ' while Hi 7 against Lo 1 on row 4 passes. Blank D passes != on both rows, and blank N
        ' fails = 5 on both, each listed once. Row 3 fails Hi 2 >= 4 and N 4 = 5. Row 1 fails only
        ' the D rule.
        Assert.Equal({"T.D=2020-01-01", "T.Hi=2", "T.Hi=5", "T.N=", "T.N=", "T.N=4"}, Check(columns, data).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub GroupsWhereClausesAndCalculatedColumns()
        Dim columns As String =
            "<Column Name=""Cust""/>" &
            "<Column Name=""Qty""><!-- big or none --><Or><!-- big --><Value Column=""Qty"" Condition=""&gt;"" Value=""10""/><Value Column=""Qty"" Condition=""="" Value=""0""/></Or></Column>" &
            "<Column Name=""Price""><Value Column=""Price"" Condition=""&gt;"" Value=""5""><Where><Value Column=""Cust"" Condition=""="" Value=""X""/></Where></Value>" &
            "<Not><Value Column=""Price"" Condition=""="" Value=""99""/></Not>" &
            "<And><Value Column=""Price"" Condition=""&gt;"" Value=""0""/><Value Column=""Price"" Condition=""&lt;"" Value=""200""/></And></Column>"
        ' XML comments, here and in the fields above, are passed over.
        Dim expressions As String = "<!-- calculated --><Expressions><Expression Name=""Total"" VB=""CDbl(Field(&quot;Qty&quot;)) * CDbl(Field(&quot;Price&quot;))"">" &
            "<Value Column=""Total"" Condition=""&lt;"" Value=""1000""/></Expression></Expressions>"
        Dim data As String = "Cust,Qty,Price" & vbLf & "X,20,10" & vbLf & "Y,5,99" & vbLf & "X,30,1" & vbLf & "Y,0,300" & vbLf & "Y,11,95" & vbLf
        ' Row 2 (Y,5,99) fails the Or and the Not. Row 3's Price 1 fails > 5 only because its Cust
        ' is X. Row 4's 300 fails the And, while its Qty 0 passes the Or. Row 5's Total of 11 × 95
        ' = 1045 fails < 1000.
        Assert.Equal({"T.Price=1", "T.Price=300", "T.Price=99", "T.Qty=5", "T.Total=1045"}, Check(columns, data, expressions).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub FixedWidthFileIsCheckedByPosition()
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""F"" Name=""f.txt"" Type=""Fixed"" HasHeader=""False""><Columns>" &
            "<Column Name=""Code"" StartAt=""1"" Length=""3""><Value Column=""Code"" Condition=""LIKE"" Value=""A*""/></Column>" &
            "<Column Name=""Num"" StartAt=""4"" Length=""2""><Value Column=""Num"" Condition=""&gt;="" Value=""10""/></Column></Columns></File>"),
            "f.txt", "A0112" & vbLf & "B0205" & vbLf)
        ' StartAt counts from 1, so A0112 splits into A01 and 12 and passes. B0205 gives B02,
        ' which fails LIKE A*, and 05, which keeps its zero and is below 10.
        Assert.Equal({"F.Code=B02", "F.Num=05"}, run.Run().Errors.OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub LinkWithEnforceMarksMissingForeignKeys()
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""O"" Name=""o.csv"" HasHeader=""True"" Delimiter="",""><Columns><Column Name=""Cust""/></Columns></File>" &
            "<File Alias=""C"" Name=""c.csv"" HasHeader=""True"" Delimiter="","" Lookup=""True""><Columns><Column Name=""Code""/></Columns></File><!-- orders to customers -->" &
            "<Link DataFile=""O"" ForeignKey=""Cust"" Lookup=""C"" PrimaryKey=""Code""><Enforce/></Link>"),
            "o.csv", "Cust" & vbLf & "X" & vbLf & "Z" & vbLf & "Y" & vbLf, "c.csv", "Code" & vbLf & "X" & vbLf & "Y" & vbLf)
        ' A second load of the definition replaces the first.
        run.Load().Schema.LoadDefinition(IO.Path.Combine(run.Folder, "schema.xml"))
        ' One expected error: Z has no Code in c.csv, and the link loaded twice yields it once.
        Assert.Equal({"O.Cust=Z"}, run.Run().Errors)
    End Sub

    <Fact>
    Public Sub WhereThroughALinkReadsEveryRowAndAMistypedKeyIsASchemaError()
        Dim link As String = "<File Alias=""C"" Name=""c.csv"" HasHeader=""True"" Delimiter="","" Lookup=""True""><Columns><Column Name=""Code""/><Column Name=""Country""/></Columns></File>" &
            "<Link DataFile=""O"" ForeignKey=""Cust"" Lookup=""C"" PrimaryKey=""Code""/>"
        Dim run As New SchemaRun("schema.xml", SchemaRun.Xml(
            "<File Alias=""O"" Name=""o.csv"" HasHeader=""True"" Delimiter="",""><Columns><Column Name=""Cust""/>" &
            "<Column Name=""Qty""><Required><Where><Value Column=""C.Country"" Condition=""="" Value=""DE""/></Where></Required></Column></Columns></File>" & link),
            "o.csv", "Cust,Qty" & vbLf & "C1," & vbLf & "," & vbLf & "C2," & vbLf & "C1," & vbLf, "c.csv", "Code,Country" & vbLf & "C1,DE" & vbLf & "C2,FR" & vbLf,
            "bad.xml", SchemaRun.Xml("<File Alias=""O"" Name=""o.csv"" HasHeader=""True"" Delimiter="",""><Columns><Column Name=""Cust""/></Columns></File>" & link.Replace("ForeignKey=""Cust""", "ForeignKey=""Custt""")))
        ' Rows 1 and 4 (C1, DE) fail Required. C2 is FR, so its Where is false. The blank Cust on
        ' row 2 finds no lookup row and does not fail.
        Assert.Equal({"O.Qty=", "O.Qty="}, run.Run().Errors)
        ' Rows count data lines from 1, after the header.
        Assert.Equal({1, 4}, run.Schema.DataSources.First().Errors.Select(Function(e) e.Row))
        ' An edited rule keeps its Where, read through the link as before.
        Dim qty As DataSources.DataColumn = run.Load().Schema.DataSources.First().Column("Qty")
        qty.ReplaceDataRule(qty.Checks.First(), New RequiredChecker(qty.Checks.First().Parent, qty))
        Assert.Equal({1, 4}, run.Run().Schema.DataSources.First().Errors.Select(Function(e) e.Row))
        ' bad.xml names Custt as the key, which is no column of O, and loading it throws
        ' XmlException.
        Assert.Throws(Of Xml.XmlException)(Sub() run.Load("bad.xml"))
    End Sub

End Class
