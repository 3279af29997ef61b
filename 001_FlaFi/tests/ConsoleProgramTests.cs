using Xunit;

namespace FlaFi.Tests
{
    public class ConsoleProgramTests
    {
        internal const string Schema = @"<?xml version=""1.0""?>
<?xml-stylesheet type='text/xsl' href='schema.xslt'?>
<ValidationSchema Name=""Orders"" ErrorLog=""errors.txt"" ExecutionLog=""execution.txt"">
  <File Alias=""Orders"" Name=""orders.csv"" HasHeader=""True"" Delimiter="","">
    <Columns>
      <Column Name=""Id""><Required/></Column>
      <Column Name=""Qty""><Value Column=""Qty"" Condition=""&gt;"" Value=""0""/></Column>
    </Columns>
  </File>
</ValidationSchema>";

        [Fact]
        public void ExitCodeIsZeroForCleanDataAndOneWithADataError()
        {
            Assert.Equal(0, new ConsoleRun("orders.xml", Schema, "orders.csv", "Id,Qty\n1,2\n2,5\n").Run("orders.xml -silent").ExitCode);
            Assert.Equal(1, new ConsoleRun("orders.xml", Schema, "orders.csv", "Id,Qty\n1,2\n2,0\n").Run("orders.xml -silent").ExitCode);
        }
    }
}
