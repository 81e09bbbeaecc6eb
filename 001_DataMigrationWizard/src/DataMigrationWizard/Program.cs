using System;
using System.Windows.Forms;

namespace DataMigrationWizard {
	/// <summary>
	/// Defines the entry function of application, parse arguments beginning from the command line.
	/// </summary>
	static class Program {
		/// <summary>
		/// Defines the application's entry point.
		/// </summary>
		[STAThread]
		static void Main(string[] args) {
			// Defaults apply when an option is absent: source type 0 (VistaDB 2.1 in the help
			// text) and the code page of the system's ANSI encoding.
			MigrationType mt = MigrationType.VistaDB;

			bool silentMode = false;
			bool unicode = false;
			bool overrite = false;
			bool removeOLEHeaders = false;

			string source = string.Empty;
			string script = string.Empty;
			string connStr = string.Empty;
			string destination = string.Empty;
			string sourcePwd = null;
			string destPwd = null;
			int cypher = 0;
			int codePage = System.Text.Encoding.Default.CodePage;

			try {
				// An option's value is not consumed here. It is passed over on the next pass only
				// because it lacks a leading '-' or '/'. A value that starts with '-' is read as an
				// option, and an unknown option shows help and ends; one that starts with '/' and
				// names no option is an absolute path and is passed over like any value.
				for(int i = 0, count = args.Length; i < count; i++) {
					string arg = args[i];
					if(arg.Length >= 1) {
						if(arg[0] == '-' || arg[0] == '/') {
							arg = arg.Substring(1);
							// Matching is case-insensitive after the prefix, so "-Silent" and
							// "/silent" are the same option.
							switch(arg.ToLower()) {
								case "type":
									// Any integer is accepted. One that matches no case in the
									// silent switch leaves dme null, and the run ends without
									// migrating.
									mt = (MigrationType)Int32.Parse(args[i + 1]);
									break;
								case "cypher":
									cypher = Int32.Parse(args[i + 1]);
									break;
								case "constr":
									connStr = args[i + 1];
									break;
								case "silent":
									silentMode = true;
									break;
								case "source":
									source = args[i + 1];
									break;
								case "destination":
									destination = args[i + 1];
									break;
								case "sourcepwd":
									sourcePwd = args[i + 1];
									break;
								case "destpwd":
									destPwd = args[i + 1];
									break;
								case "console":
									showConsole = true;
                                    break;
								case "script":
									script = args[i + 1];
									break;
								case "unicode":
									unicode = true;
									break;
								case "overrite":
									overrite = true;
									break;
								case "oleheaders":
									removeOLEHeaders = true;
									break;
								case "codepage":
									codePage = Int32.Parse(args[i + 1]);
                                    break;
								default:
									if(args[i][0] == '/') break;
									ShowHelp();
									return;
							}
                        }
                    }
                }
			} catch {
				// Reached when an option is last with no value after it, or when a number does not
				// parse. Help is shown and nothing is migrated.
				ShowHelp();
				return;
			}

			// The interactive form receives none of the options parsed above.
			if(!silentMode) {
				Application.EnableVisualStyles();
				Application.SetCompatibleTextRenderingDefault(false);
				Application.Run(new MainForm());
			} else {
				DataMigrationEngine dme = null;
				switch(mt) {
					case MigrationType.VistaDB:
						dme = new DataMigrationEngine(source, sourcePwd, cypher, destination, destPwd, codePage, unicode, !overrite);
						break;
					case MigrationType.SQL:
					case MigrationType.Access:
						// SQL Server and Access share one constructor, which takes the connection
						// string and the type. Only this path passes removeOLEHeaders.
						dme = new DataMigrationEngine(connStr, destination, destPwd, codePage, unicode, removeOLEHeaders, mt, !overrite);
						break;
					case MigrationType.SqlServerCe:
						dme = new DataMigrationEngine(source, sourcePwd, destination, destPwd, codePage, unicode, !overrite);
						break;
				}
				try {
					// Checking is migration engine was successfully created
					if(dme == null) {
						return;
					}
                    // Specifing the script file
					dme.ScriptFile = script;
                    // If console mode is enabled - creates console
					if(showConsole) {
						// The console is created before loading starts, so every callback below
						// has somewhere to write.
						OutputConsole.CreateConsole();
                    }
					// Loading database structure
					dme.LoadDatabaseStructure(null);
                    // Starting migration process
					dme.GenerateDestinationDatabase(new AddMessageDelegate(AddMessage), new ProgressBarDelegate(ProgressBar), new ProgressStatusDelegate(ProgressStatus));
				} finally {
					// Freeing console resources if necessary
					if(showConsole) {
						// Waits for input so the output stays readable. It runs even when the
						// migration throws.
						Console.Read();
						OutputConsole.ReleaseConsole();
					}
				}
			}
        }

		/// <summary>
		/// Shows new console and writes to the console usage notes of DataMigrationWizard.exe and detailed information about each argument.
		/// </summary>
		static void ShowHelp() {
			try {
				// Help gets its own console. The finally releases it even if writing fails.
				OutputConsole.CreateConsole();
				Console.WriteLine("Using: DataMigrationWizard.exe [[-source string] [-sourcepwd string]");
				Console.WriteLine("       [-cypher number] | [-constr string]] [-type number]");
				Console.WriteLine("       [-destination string] [-destpwd string] [-type number]");
				Console.WriteLine("       [-destination string] [-destpwd string] [-unicode] [-overrite]");
				Console.WriteLine("       [-oleheaders] [-codepage number] [-script string] [-silent] [-console]");
				Console.WriteLine("Parameters:");
				Console.WriteLine("-source string-------------------Source database file name.");
				Console.WriteLine("-sourcepwd string----------------Password for source database");
				Console.WriteLine("-cypher number-------------------Sets type of Cypher for source database");
				Console.WriteLine("                                 (Only for migration from VistaDB 2.1)");
				Console.WriteLine("-constr string-------------------Sets connection string to the source database");
				Console.WriteLine("                                 (Only for migration from Access and SQL Server");
				Console.WriteLine("-type number---------------------Sets the type of source database");
				Console.WriteLine("                                 0 - VistaDB 2.1 (default)");
				Console.WriteLine("                                 1 - Sql Server");
				Console.WriteLine("                                 2 - Access ");
				Console.WriteLine("                                 3 - Sql Server Ce");
				Console.WriteLine("-destination string--------------Sets destination database file name.");
				Console.WriteLine("-destpwd string------------------Sets destination database password.");
				Console.WriteLine("-unicode-------------------------Treads character data as unicode characters.");
				Console.WriteLine("-overrite------------------------Overrites destination database if it exist.");
				Console.WriteLine("-oleheaders----------------------Removes ole headers from bitmaps");
				Console.WriteLine("-codepage number-----------------Sets codepage for characters");
				Console.WriteLine("-script string-------------------Sets path to migration script file");
				Console.WriteLine("                                 which will be used in migration.");
				Console.WriteLine("-silent--------------------------DMW will works in the silent mode");
				Console.WriteLine("-console-------------------------Show process of migration to the console");
				Console.Read();
			} finally {
				OutputConsole.ReleaseConsole();
			}
		}

        /// <summary>
        /// Set by -console. The callbacks below write nothing while it is false.
        /// </summary>
        private static bool showConsole = false;

		/// <summary>
		/// Adds message to console.
		/// </summary>
		/// <param name="s">Message to add.</param>
		static void AddMessage(string s) {
			if(showConsole) {
				Console.WriteLine(s);
			}
		}

		/// <summary>
		/// Handles progress bar call.
		/// </summary>
		/// <param name="percents">Persantage of progress execution. Between 0 and 100.</param>
		static void ProgressBar(int percents) {}

		/// <summary>
		/// Handles progress status call.
		/// </summary>
		/// <param name="s">Message about processed process.</param>
		static void ProgressStatus(string s) {
			if(showConsole) {
				Console.WriteLine(s);
			}
		}
	}
}
