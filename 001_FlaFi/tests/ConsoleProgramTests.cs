/*
 * Runs the console program end to end through ConsoleRun against a small orders schema, checking
 * exit codes and printed text. Clean data gives 0 and data errors give 1. Execution errors or a
 * cancelled run give 2, and a broken or ambiguous schema gives 3. An unknown constant switch, or
 * one without a value, gives 6.
 */
using Xunit;

namespace FlaFi.Tests
{
    public class ConsoleProgramTests
    {
        /// <summary>
        /// Shared schema: orders.csv has a header, Id must be present, and Qty must be greater than
        /// the constant MinQty, which defaults to 0.
        /// </summary>
        internal const string Schema = @"<?xml version=""1.0""?>
<?xml-stylesheet type='text/xsl' href='schema.xslt'?>
<ValidationSchema Name=""Orders"" ErrorLog=""errors.txt"" ExecutionLog=""execution.txt"">
  <File Alias=""Orders"" Name=""orders.csv"" HasHeader=""True"" Delimiter="","">
    <Columns>
      <Column Name=""Id""><Required/></Column>
      <Column Name=""Qty""><Value Column=""Qty"" Condition=""&gt;"" Value=""[Constant(&quot;MinQty&quot;)]""/></Column>
    </Columns>
  </File>
  <Constants><Constant Name=""MinQty"" Value=""0""/></Constants>
</ValidationSchema>";

        [Fact]
        public void ExitCodeIsZeroForCleanDataAndOneWithADataError()
        {
            Assert.Equal(0, new ConsoleRun("orders.xml", Schema, "orders.csv", "Id,Qty\n1,2\n2,5\n").Run("orders.xml -silent").ExitCode);
            // Qty 0 is not greater than MinQty 0, so this single failing row turns the exit code
            // to 1.
            Assert.Equal(1, new ConsoleRun("orders.xml", Schema, "orders.csv", "Id,Qty\n1,2\n2,0\n").Run("orders.xml -silent").ExitCode);
        }
    
        [Fact]
        public void ErrorsSwitchPrintsEachErrorAndSilentPrintsNothing()
        {
            string output = new ConsoleRun("orders.xml", Schema, "orders.csv", "Id,Qty\n1,2\n,-3\n").Run("orders.xml -errors").Output;
            Assert.Contains("Orders validated", output);
            // Row 2 breaks both rules, with an empty Id and Qty -3 not above 0. Each error line
            // carries the offending value, so the empty Id leaves only separators around the
            // column name.
            Assert.Contains("-3  -  Orders.Qty   -   -3", output);
            Assert.Contains("  -  Orders.Id   -   ", output);
            Assert.Equal("", new ConsoleRun("orders.xml", Schema, "orders.csv", "Id,Qty\n1,2\n,-3\n").Run("orders.xml -silent").Output.Trim());
        }

        [Fact]
        public void ConstantIsSetFromTheCommandLine()
        {
            var run = new ConsoleRun("orders.xml", Schema, "orders.csv", "Id,Qty\n1,2\n2,5\n");
            Assert.Equal(0, run.Run("orders.xml -silent").ExitCode);
            // The switch name matches the constant regardless of case, so MinQty becomes 3 and Qty
            // 2 fails. -MaxQty names no constant and -MinQty lacks a value, and both give 6.
            Assert.Equal(1, run.Run("orders.xml -silent -minqty 3").ExitCode);
            Assert.Equal(6, run.Run("orders.xml -silent -MaxQty 3").ExitCode);
            Assert.Equal(6, run.Run("orders.xml -silent -MinQty").ExitCode);
        }

        [Fact]
        public void WithoutASchemaArgumentTheOnlyXmlInTheFolderIsTaken()
        {
            var run = new ConsoleRun("orders.xml", Schema, "orders.csv", "Id,Qty\n1,2\n2,0\n");
            // Without a schema argument the program picks orders.xml as the only xml file in the
            // folder, and Qty 0 then fails.
            Assert.Equal(1, run.Run("-silent").ExitCode);
            Assert.Equal(1, run.Run("").ExitCode);
            var two = new ConsoleRun("a.xml", Schema, "b.xml", Schema, "orders.csv", "Id,Qty\n1,2\n");
            // With two xml files there is no single schema to take, so the run ends with 3.
            Assert.Equal(3, two.Run("-silent").ExitCode);
        }

        [Fact]
        public void AnotherKeyAndThenCCancelARunningValidation()
        {
            var rows = new System.Text.StringBuilder("Id,Qty\n");
            // Enough rows that validation is still running when the typed keys arrive.
            for (int i = 0; i < 100000; i++) rows.Append(i).Append(",1\n");
            // x, then c to cancel, then a key for "Press any Key to Exit".
            var run = new ConsoleRun("orders.xml", Schema, "orders.csv", rows.ToString()).Run("orders.xml", "xc ");
            // After x, c cancels the validation, which counts as an execution error with exit code
            // 2.
            Assert.Equal(2, run.ExitCode);
            Assert.Contains("Validation failed due to execution errors: Process was", run.Output);
        }

        [Fact]
        public void BrokenSchemaAndExecutionErrorsHaveTheirExitCodes()
        {
            // Truncated XML cannot be read as a schema, giving 3.
            Assert.Equal(3, new ConsoleRun("orders.xml", "<ValidationSchema><File").Run("orders.xml -silent").ExitCode);
            // No orders.csv is written here, so the missing data file is reported as an execution
            // error.
            var run = new ConsoleRun("orders.xml", Schema).Run("orders.xml");
            Assert.Equal(2, run.ExitCode);
            Assert.Contains("Validation failed due to execution errors: File not found", run.Output);
        }
    }
}
