/*
 * Console entry point that loads a flat file schema, applies variable values from the command
 * line, starts the schema checks and waits for them to finish, returning the highest error level
 * seen as the exit code. Run takes the schema path from the arguments or from the working
 * directory and builds the schema through the files property, which wires the schema-wide
 * Validated handler; Run then attaches a handler to each data source. All messages go through the
 * NotifyUser and SpoolErrors delegates, which the -silent and -errors switches replace. While the
 * checks run, a one-second timer draws progress dots and reads keys for cancellation, and the main
 * thread spins on the volatile _validation_complete flag that the event handlers set.
 */
using System;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Xml;
using System.Threading;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using FlatFileLibrary;
using FlatFileLibrary.DataSources;

namespace FlaFi
{
    internal static class Program
    {
        [STAThread]
        public static int Main(string[] args)
        {
            // The value returned by Run becomes the process exit code.
            return global::FlaFi.Main.Run(args);
        }
    }

    internal static class Main
    {
        // Error level enumeration values
        private enum ErrorLevel
        {
            /// <summary>
            /// Ordered by severity, because SetErrorLevel only ever raises the stored level:
            /// DataError (1) followed by SchemaError (3) ends at 3, and so does the reverse order.
            /// </summary>
            Success = 0,
            DataError = 1,
            ExecutionError = 2,
            SchemaError = 3,
            Cancelled = 4,
            Timeout = 5,
            WrongVariable = 6
        }

        /// <summary>
        /// Volatile so that the empty spin loop in Run rereads the flag on each pass while event
        /// handlers and the failure paths set it.
        /// </summary>
        private static volatile bool _validation_complete;

        /// <summary>
        /// Run assigns both delegates before any output, including the output from GetSchemaPath,
        /// so they must not be used before Run starts.
        /// </summary>
        public static NotifyUserSub NotifyUser;
        public static SpoolErrorsSub SpoolErrors;

        /// <summary>
        /// The exit code, changed only through SetErrorLevel, so it stays 0 when nothing fails.
        /// </summary>
        private static int _error_level = 0;

        private static FlatFileSchema _files;
        /// <summary>
        /// The setter moves the files_Validated subscription from the old schema to the new one, so
        /// replacing the schema never leaves a stale or doubled handler; Synchronized makes the
        /// setter take the type-wide lock.
        /// </summary>
        private static FlatFileSchema files
        {
            get { return _files; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler<SchemaValidatedEventArgs> handler = files_Validated;
                if (_files != null)
                {
                    _files.Validated -= handler;
                }
                _files = value;
                if (_files != null)
                {
                    _files.Validated += handler;
                }
            }
        }

        [STAThread]
        public static int Run(string[] CmdArgs)
        {
            bool quiet_mode = false;
            string schema_path = null;

            // The defaults are set on every call, before the arguments are parsed, because the
            // switch cases below overwrite them.
            NotifyUser = new NotifyUserSub(Console.WriteLine);
            SpoolErrors = new SpoolErrorsSub(DummySpoolErrors);

            // Get command line <schema path>
            if ((CmdArgs == null) || (CmdArgs.Length == 0))
            {
                NotifyUser( "Please provide path to the Flat File Schema as an argument");
            }
            else
            {
                // Each argument is checked against the two exact, case-sensitive switches; any
                // other argument is kept as the schema path only if it names an existing file
                // whose extension is .xml in any letter case, and the last such argument wins.
                foreach (string value in CmdArgs)
                {
                    switch (value)
                    {
                        case pSilent:
                            quiet_mode = true;
                            NotifyUser = new NotifyUserSub(NoOutput);
                            break;
                        case pErrors:
                            SpoolErrors = new SpoolErrorsSub(ConsoleSpoolErrors);
                            break;
                        default:
                            if ((System.IO.File.Exists(value) & Strings.UCase(System.IO.Path.GetExtension(value)) == ".XML")) { schema_path = value; }
                            break;
                    }
                }
            }

            // Check schema path
            if (string.IsNullOrEmpty(schema_path)) { schema_path = GetSchemaPath(); }

            // Notify about wrong schema path
            if (string.IsNullOrEmpty(schema_path))
            {
                // Reached when neither the arguments nor GetSchemaPath produced a path;
                // GetSchemaPath has already printed its own reason, and control falls through to
                // the FinishWithError call at the end of Run.
                NotifyUser( "Please provide Flat File Schema path as a parameter or put Schema file into the directory with EXE file");
                SetErrorLevel(ErrorLevel.SchemaError);
            }
            else
            {
                NotifyUser( $"Starting processing of:{schema_path}");
                NotifyUser( LineSeparator);
                // Collects every setup failure so that the single check after the catch blocks
                // exits with the level already recorded.
                bool setup_failed = false;
                // run validation checks
                try
                {
                    // parse XML schema
                    files = new FlatFileSchema(System.IO.Path.GetFullPath(schema_path));

                    // setting variables from command line
                    for (int index = 0; index <= Information.UBound(CmdArgs); index++)
                    {
                        string value = CmdArgs[index];
                        // Second pass after the schema has loaded: any dash argument other than
                        // the two switches must name a schema constant, matched
                        // case-insensitively, and the next argument becomes its value; for
                        // example, "-Region north" sets Region to "north". The value argument is
                        // visited on the next pass too and is looked up only if it starts with
                        // "-".
                        if ((value.StartsWith("-", StringComparison.Ordinal) & !((value == pSilent) | (value == pErrors))))
                        {
                            bool found = false;
                            bool value_missing = false;
                            foreach (ReplacementVariable temp_variable in files.Constants)
                            {
                                if (value.ToUpper() == "-" + temp_variable.Name.ToUpper())
                                {
                                    found = true;
                                    // UBound is the last index, so a following value exists only
                                    // when index is below it; with three arguments UBound is 2,
                                    // and a variable name at index 2 has no value.
                                    if (Information.UBound(CmdArgs) > index)
                                    {
                                        temp_variable.Value = CmdArgs[index + 1];
                                    }
                                    else
                                    {
                                        NotifyUser( $"Variable value is missing in the command line: {value}");
                                        SetErrorLevel(ErrorLevel.WrongVariable);
                                        value_missing = true;
                                    }
                                    break;
                                }
                            }

                            // The first missing value or unknown name stops the loop, so no later
                            // arguments are applied.
                            if (value_missing)
                            {
                                setup_failed = true;
                                break;
                            }

                            if (!found)
                            {
                                NotifyUser( $"Variable was not found in the schema: {value}");
                                SetErrorLevel(ErrorLevel.WrongVariable);
                                setup_failed = true;
                                break;
                            }
                        }
                    }

                    // Each data source is cast to Table; a source of another type throws
                    // InvalidCastException, which the general catch records as ExecutionError.
                    if (!setup_failed)
                    {
                        // attash events
                        foreach (FlatFileLibrary.DataSources.DataSource file in files.DataSources)
                        {
                            ((Table)file).Validated += FileValidationComplete;
                        }
                    }
                }
                catch (XmlException xmlerr)
                {
                    // XmlException is caught before Exception so that a malformed schema maps to
                    // SchemaError (3) rather than ExecutionError (2).
                    NotifyUser( $"Error in xml file:{xmlerr.Message}");
                    SetErrorLevel(ErrorLevel.SchemaError);
                    setup_failed = true;
                }
                catch (Exception error)
                {
                    NotifyUser( $"Error during execution:{error.Message}");
                    SetErrorLevel(ErrorLevel.ExecutionError);
                    setup_failed = true;
                }

                if (setup_failed)
                {
                    return FinishWithError(quiet_mode);
                }

                // launch checks
                try
                {
                    // A null handle from RunChecks means the checks did not start. The handle is
                    // kept in do_checks for CheckCancellation, which sets it when c is pressed.
                    do_checks = files.RunChecks();
                    if (do_checks != null)
                    {
                        NotifyUser( $"Validation Started: {Conversions.ToString(DateAndTime.Now)}");
                        NotifyUser( "Press [c] to cancel validation.");
                        NotifyUser( LineSeparator);
                    }
                    else
                    {
                        SetErrorLevel(ErrorLevel.SchemaError);
                        NotifyUser( "Validation Start Failed.");
                        // Setting the flag directly lets the wait loop below exit at once instead
                        // of spinning with nothing running.
                        _validation_complete = true;
                    }
                }
                catch (Exception)
                {
                    SetErrorLevel(ErrorLevel.SchemaError);
                    NotifyUser( "Validation Failed.");
                    _validation_complete = true;
                }

                // tempraly hold driving application while the checks complete
                waiting_for_key = false;
                // System.Timers.Timer raises Elapsed on thread-pool threads. In quiet mode no
                // handlers are attached, so the ticks do nothing.
                System.Timers.Timer screen_update_timer = new System.Timers.Timer(1000);
                if (!quiet_mode)
                {
                    screen_update_timer.Elapsed += Main.ProcessingFile;
                    screen_update_timer.Elapsed += Main.CheckCancellation;
                }

                screen_update_timer.Enabled = true;

                // Spins until files_Validated, a failing file handler or a failed start sets
                // _validation_complete.
                do
                {
                } while (!_validation_complete);

                // clean up output
                waiting_for_key = true;
                // waiting_for_key was set just before this so that later ticks start no new
                // ReadKey, but the timer is still enabled here, so a tick can still draw a dot
                // between these writes.
                ConsoleCleanLine();
                NotifyUser( LineSeparator);
                NotifyUser( $"Validation complete: {Conversions.ToString(DateAndTime.Now)}");
                screen_update_timer.Enabled = false;
                ConsoleCleanLine();
                // In quiet mode NotifyUser is NoOutput, so this prompt is not shown and no key is
                // awaited.
                NotifyUser( $"Press any Key to Exit");
                if (!quiet_mode)
                {
                    Console.ReadKey();
                }

                // The highest level recorded by any handler or failure path, or 0 when none were
                // recorded.
                return _error_level;
            }

            // Reached only when no schema path was found.
            return FinishWithError(quiet_mode);
        }

        // close with failed exit status:
        private static int FinishWithError(bool quiet_mode)
        {
            // Outside quiet mode this waits for a key so the message stays readable, then returns
            // the level the caller has already set.
            if (!quiet_mode)
            {
                Console.ReadKey();
            }

            return _error_level;
        }

        const string LineSeparator = "--------------------------------------------";
        /// <summary>
        /// These switches are compared exactly, while variable names are compared
        /// case-insensitively.
        /// </summary>
        private const string pSilent = "-silent";
        private const string pErrors = "-errors";

        /// <summary>
        /// The start handle returned by RunChecks, shared between Run and the timer thread; it is
        /// null until RunChecks succeeds.
        /// </summary>
        private static AutoResetEvent do_checks;
        /// <summary>
        /// Keeps at most one blocking ReadKey pending across timer ticks; Run sets it to true after
        /// validation so no new read starts.
        /// </summary>
        private static bool waiting_for_key;

        public static string GetSchemaPath()
        {
            // Searches only the top level of the current working directory for *.xml files.
            System.Collections.ObjectModel.ReadOnlyCollection<string> Files = My.MyProject.Computer.FileSystem.GetFiles(My.MyProject.Computer.FileSystem.CurrentDirectory, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, new string[] { "*.xml" });
            // Exactly one match is used; zero or several matches print a message and return null,
            // so Run reports SchemaError.
            switch (Files.Count)
            {
                case 0:
                    {
                        NotifyUser( "Please provide Flat File Schema path as a parameter or put schema into the execution folder");
                        break;
                    }

                case 1:
                    {
                        return Files[0];
                    }

                default:
                    {
                        NotifyUser( "Please provide Flat File Schema path as a parameter or put only one schema into the execution folder");
                        break;
                    }
            }

            return null;
        }

        private static void SetErrorLevel(ErrorLevel level)
        {
            if ((int)level > _error_level) { _error_level = (int)level; }
        }
        #region console output routines
        public static void ConsoleSpoolErrors(FlatFileLibrary.DataSources.DataSource file)
        {
            if (file != null)
            {
                // Each error prints as its text, the column's full name and the offending value,
                // separated by dashes.
                foreach (FlatFileLibrary.DataSources.DataError error_data in ((Table)file).Errors)
                {
                    NotifyUser(error_data.ToString() + "  -  " + ((TableColumn)error_data.Column).FullName + "   -   " + error_data.Value);
                }
            }
        }

        /// <summary>
        /// The default handler, so errors are counted but not printed unless -errors is given.
        /// </summary>
        public static void DummySpoolErrors(FlatFileLibrary.DataSources.DataSource file) { }

        /// <summary>
        /// Ignores its arguments; it only ends the wait loop in Run.
        /// </summary>
        public static void AllChecksCompleate(object sender, SchemaValidatedEventArgs result) {
            _validation_complete = true;
        }

        public static void FileValidationComplete(object sender, SourceValidatedEventArgs e)
        {
            // A true Result means the source finished checking; any collected errors raise the
            // level to DataError and go to SpoolErrors. A false Result raises ExecutionError and
            // ends the whole wait at once, even if other sources are still running; sender must
            // then be a FlatFile for the name lookup.
            if (e.Result)
            {
                FlatFileLibrary.DataSources.DataSource data_source = (FlatFileLibrary.DataSources.DataSource)sender;

                ConsoleCleanLine();
                NotifyUser( ((Table)data_source).AliasName + " validated");
                if (((Table)data_source).Errors.Count > 0)
                {
                    SetErrorLevel(ErrorLevel.DataError);
                    SpoolErrors( data_source);
                }
            }
            else
            {
                SetErrorLevel(ErrorLevel.ExecutionError);
                NotifyUser( $"Errors during execution of file {((FlatFileLibrary.DataSources.FlatFile)sender).Name}:");
                AllChecksCompleate(files, new SchemaValidatedEventArgs(false));
            }
        }

        public static void ProcessingFile(object sender, System.Timers.ElapsedEventArgs e)
        {
            // Dots accumulate from column 0, and once the cursor is past column 4 the line is
            // wiped, so the display cycles through one to five dots.
            if (Console.CursorLeft > 4)
            {
                ConsoleCleanLine();
            }
            else
            {
                ConsloleAddDot();
            }
        }

        public static void CheckCancellation(object sender, System.Timers.ElapsedEventArgs e)
        {
            ConsoleKeyInfo key_in = new ConsoleKeyInfo();
            // The flag stops the once-a-second timer from stacking blocking ReadKey calls; after a
            // key other than c the next tick reads again, until the validation is complete.
            if (!waiting_for_key)
            {
                waiting_for_key = true;
                // WaitOne(0) polls without blocking, and on an AutoResetEvent a successful poll
                // also resets the event.
                if (do_checks != null)
                {
                    if (do_checks.WaitOne(0))
                    {
                        waiting_for_key = false;
                    }
                }

                // Blocks this timer thread until a key arrives and echoes it to the console.
                key_in = Console.ReadKey(false);
                // Upper-casing the key accepts both c and C.
                if (Conversions.ToString(Strings.UCase(key_in.KeyChar)) == "C")
                {
                    do_checks.Set();
                }
                else
                {
                    // Reading resumes on a later tick only while validation is still running.
                    waiting_for_key = _validation_complete;
                }
            }
        }

        public static void ConsoleCleanLine()
        {
            // Writes 21 spaces (nCursor 0 through 20) from column 0 and then returns to column 0,
            // so text beyond column 20 stays on the line.
            int nCursor = 0;
            Console.CursorLeft = 0;
            nCursor = 0;
            do
            {
                Console.Write(" ");
                nCursor++;
            }
            while (nCursor <= 20);
            Console.CursorLeft = 0;
        }

        public static void ConsloleAddDot()
        {
            // Stops adding dots at column 70 so the dot line does not wrap.
            if (Console.CursorLeft < 70)
            {
                Console.Write(".");
            }
        }

        /// <summary>
        /// Replaces NotifyUser under -silent, discarding every message.
        /// </summary>
        public static void NoOutput(string message) { }
        #endregion

        #region events handlers

        /// <summary>
        /// Handles completion of the whole schema: a failed result reports the schema's execution
        /// error text and raises the level to ExecutionError, and either result ends the wait loop
        /// in Run.
        /// </summary>
        private static void files_Validated(object sender, SchemaValidatedEventArgs e)
        {
            if (!e.Result) {
                NotifyUser( $"Validation failed due to execution errors: {files.ExecutionErrorText}");
                SetErrorLevel(ErrorLevel.ExecutionError);
            }
            _validation_complete = true;
        }
        #endregion
    }
}
