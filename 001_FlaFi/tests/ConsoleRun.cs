/*
 * Creates a fresh temp folder holding the given files, starts FlaFi.exe there directly or under
 * mono, and gathers its standard output on a background task. It can also type keys through a
 * pseudo-terminal, and it records the exit code and output. Run returns the same object, so one
 * folder can serve several runs in turn.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;
using System.Threading.Tasks;

namespace FlaFi.Tests
{
    /// <summary>
    /// Runs FlaFi.exe, as a user starts it, in a folder of its own with the given files.
    /// </summary>
    internal sealed class ConsoleRun
    {
        public string Folder { get; }
        public int ExitCode { get; private set; }
        public string Output { get; private set; }

        /// <summary>
        /// Arguments alternate file name and file content, so an even count is expected.
        /// </summary>
        public ConsoleRun(params string[] nameAndText)
        {
            // A GUID in the name keeps parallel runs from sharing a folder.
            Folder = Path.Combine(Path.GetTempPath(), "flafi-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Folder);
            for (int i = 0; i < nameAndText.Length; i += 2)
            {
                File.WriteAllText(Path.Combine(Folder, nameAndText[i]), nameAndText[i + 1]);
            }
        }

        /// <summary>
        /// Keys in input are typed on a terminal (util-linux script), as Mono's ReadKey reads no
        /// pipe: the first once the run offers [c], each next one 1.5 s later.
        /// </summary>
        public ConsoleRun Run(string arguments, string input = "")
        {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FlaFi.exe");
            bool mono = Type.GetType("Mono.Runtime") != null;
            string program = mono ? "mono" : exe, args = (mono ? "\"" + exe + "\" " : "") + arguments;
            if (input.Length > 0)
            {
                // script runs the command on a pseudo-terminal and discards its log to /dev/null.
                // Inner quotes are escaped because the whole command sits inside double quotes,
                // and stty fixes the size at 80 by 24.
                args = "-qec \"stty cols 80 rows 24; " + program + " " + args.Replace("\"", "\\\"") + "\" /dev/null";
                program = "script";
            }
            var start = new ProcessStartInfo(program, args)
            {
                WorkingDirectory = Folder,
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
            };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process process = Process.Start(start))
            {
                var output = new StringBuilder();
                // Reads character by character so a prompt such as [c] becomes visible before any
                // newline follows it; the lock guards against the polling thread.
                var reader = Task.Run(() => { int c; while ((c = process.StandardOutput.Read()) >= 0) lock (output) output.Append((char)c); });
                // Polls every 100 ms, up to 600 times (60 s), until the [c] offer shows.
                for (int waited = 0; input.Length > 0 && waited < 600 && !Text(output).Contains("[c]"); waited++) Thread.Sleep(100);
                foreach (char key in input)
                {
                    Thread.Sleep(1500);
                    process.StandardInput.Write(key);
                    process.StandardInput.Flush();
                }
                process.StandardInput.Close();
                // Allows 60 s for the process to exit, then 5 s for the reader to drain; otherwise
                // the process is killed and the output so far is thrown.
                bool ended = process.WaitForExit(60000) && reader.Wait(5000);
                Output = Text(output);
                if (!ended) { process.Kill(); throw new TimeoutException(Output); }
                ExitCode = process.ExitCode;
            }
            return this;
        }

        private static string Text(StringBuilder output) { lock (output) return output.ToString(); }

        /// <summary>
        /// Reads a file from the run folder, for example one the program wrote.
        /// </summary>
        public string Text(string name) => File.ReadAllText(Path.Combine(Folder, name));

        public bool Exists(string name) => File.Exists(Path.Combine(Folder, name));
    }
}
