using System;
using System.Diagnostics;
using System.IO;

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

        public ConsoleRun(params string[] nameAndText)
        {
            Folder = Path.Combine(Path.GetTempPath(), "flafi-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Folder);
            for (int i = 0; i < nameAndText.Length; i += 2)
            {
                File.WriteAllText(Path.Combine(Folder, nameAndText[i]), nameAndText[i + 1]);
            }
        }

        public ConsoleRun Run(string arguments, string input = "")
        {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FlaFi.exe");
            bool mono = Type.GetType("Mono.Runtime") != null;
            var start = new ProcessStartInfo(mono ? "mono" : exe, (mono ? "\"" + exe + "\" " : "") + arguments)
            {
                WorkingDirectory = Folder,
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
            };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process process = Process.Start(start))
            {
                process.StandardInput.Write(input);
                process.StandardInput.Close();
                Output = process.StandardOutput.ReadToEnd();
                if (!process.WaitForExit(60000)) { process.Kill(); throw new TimeoutException(Output); }
                ExitCode = process.ExitCode;
            }
            return this;
        }

        public string Text(string name) => File.ReadAllText(Path.Combine(Folder, name));

        public bool Exists(string name) => File.Exists(Path.Combine(Folder, name));
    }
}
