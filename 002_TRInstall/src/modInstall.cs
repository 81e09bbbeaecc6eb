/*
 * Runs as an installer helper whose mode comes from the first argument. "/trrunchk" only warns
 * when a TRunner process is running. "/install" migrates an old database, deletes leftover data
 * files, registers the program in the per-user Run key, writes the chosen shortcuts and can start
 * the program. "/uninstall" removes the Run value, shortcuts and files, and deletes folders once
 * empty, using ClearFldrs for nested folders. Failures in single steps are appended to a text log,
 * which is then thrown as one exception so a single message box lists them all.
 */
using System;
using System.Diagnostics;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.FileIO;
namespace TRInstall
{
	internal static class modInstall
	{
		[STAThread]
		public static void Main(string[] sArg)
		{
			string sFile;
			Process p;
			ShellLink.ShellShortcut w;
			string sUnDir;
			string sMenuDir;
			string sLogFile = "";
			string[] sParts;
			try
			{
				// Only "/trrunchk", "/install" and "/uninstall" do anything; any other first
				// argument leaves Main with no effect.
				if (sArg[0] == "/trrunchk")
				{
					try
					{
						if (Process.GetProcessesByName("TRunner").Length != 0)
						{
							Interaction.MsgBox("An instance of TaskRunner is currently running.\n\nPLEASE CLOSE TaskRunner BEFORE continuing. Once you have exited the program, click OK.", MsgBoxStyle.Critical, "TaskRunner");
						}
						// Returns whether or not a process was found; the message box only pauses
						// until the user clicks OK.
						return;
					}
					catch (Exception)
					{
						Interaction.MsgBox("Please make sure that no other instances of TaskRunner are running before continuing with this installation.", MsgBoxStyle.Information, null);
						return;
					}
				}
				// Folders are trimmed of a trailing backslash so that appending "\\name" yields
				// exactly one separator.
				string sOldDir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData).TrimEnd('\\') + "\\TaskRunner";
				string sDsktpFldr = Environment.GetFolderPath(Environment.SpecialFolder.Desktop).TrimEnd('\\');
				string sQLFldr = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData).TrimEnd('\\') + "\\Microsoft\\Internet Explorer\\Quick Launch";
				if (sArg[0] == "/install")
				{
					// sArg[5] holds "installDir;menuDir", e.g. "C:\Apps\TR\;" gives sUnDir
					// "C:\Apps\TR" and an empty sMenuDir; with no ';' sParts[1] throws and the
					// outer handler reports it.
					sParts = Strings.Split(sArg[5], ";", -1, CompareMethod.Binary);
					sUnDir = sParts[0].TrimEnd('\\');
					sMenuDir = sParts[1].TrimEnd('\\');
					// Migration runs only when an old .vdb exists and no .vdb3 exists yet, so
					// running install again never overwrites migrated data. The process is awaited
					// so the old .vdb is not deleted by the cleanup below while it is still being
					// read, and a failed migration stops the install with the old .vdb kept.
					if (File.Exists(sUnDir + "\\TRunner.vdb") && !File.Exists(sUnDir + "\\TRunner.vdb3"))
					{
						string sMigration = sUnDir + "\\DMW\\DataMigrationWizard.exe";
						p = Process.Start(sMigration, "/silent /source \"" + sUnDir + "\\TRunner.vdb\" /destination \"" + sUnDir + "\\TRunner.vdb3\"");
						p.WaitForExit();
						// Success needs both exit code 0 and the new file on disk.
						bool bMigrated = p.ExitCode == 0 && File.Exists(sUnDir + "\\TRunner.vdb3");
						p.Dispose();
						if (!bMigrated)
						{
							// Reaches the outer catch, so every later install step is skipped.
							throw new Exception("The old database could not be migrated. It was left in place.");
						}
					}
					if (Directory.Exists(sUnDir))
					{
						string[] asFiles = Directory.GetFiles(sUnDir);
						for (int i = 0; i < asFiles.Length; i++)
						{
							sFile = asFiles[i];
							try
							{
								// Path.GetExtension keeps the dot, so "TRunner.vdb3" yields
								// ".vdb3" and survives while ".vdb" goes; extensions compare
								// case-sensitively, file names after lowercasing. Files whose
								// deletion fails are skipped silently.
								if (Path.GetExtension(sFile) == ".vdb" || Path.GetExtension(sFile) == ".vdc" || Path.GetExtension(sFile) == ".dat" || Strings.LCase(Path.GetFileName(sFile)) == "trunner.cfg" || Strings.LCase(Path.GetFileName(sFile)) == "trunner.data" || Strings.LCase(Path.GetFileName(sFile)) == "trunner.backup" || Strings.LCase(Path.GetFileName(sFile)) == "trunner.log" || Strings.LCase(Path.GetFileName(sFile)) == "vistadb20.dll" || Strings.LCase(Path.GetFileName(sFile)) == "trinstall.exe")
									File.Delete(sFile);
							}
							catch (Exception)
							{
							}
						}
					}
					if (Directory.Exists(sUnDir + "\\DMW"))
					{
						// Removes the migration tool folder and everything in it, after any
						// migration has finished.
						Microsoft.VisualBasic.FileIO.FileSystem.DeleteDirectory(sUnDir + "\\DMW", DeleteDirectoryOption.DeleteAllContents);
					}
					try
					{
						// CreateSubKey makes sure the Run key exists, so the OpenSubKey call
						// after it does not return null.
						Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run").Close();
						using (Microsoft.Win32.RegistryKey runKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run", true))
						{
							// The path is stored in quotes so an install directory with spaces is
							// still read as one path.
							runKey.DeleteValue("TRunner", false);
							runKey.SetValue("TRunner", "\"" + sUnDir + "\\TRunner.exe\"");
						}
						// sArg[1] to sArg[4] are toggles for Desktop, Quick Launch, Program Menu
						// and starting the program; only the exact text "/1" turns one on.
						if (sArg[1] == "/1" && Directory.Exists(sDsktpFldr))
						{
							// An existing link is deleted first so the new one is written from
							// scratch.
							if (File.Exists(sDsktpFldr + "\\TaskRunner.lnk"))
							{
								File.Delete(sDsktpFldr + "\\TaskRunner.lnk");
							}
							w = new ShellLink.ShellShortcut(sDsktpFldr + "\\TaskRunner.lnk");
							w.Path = sUnDir + "\\TRunner.exe";
							w.WorkingDirectory = sUnDir;
							w.Description = "TaskRunner";
							w.IconPath = sUnDir + "\\runner.ico";
							w.WindowStyle = ProcessWindowStyle.Normal;
							w.Save();
							w.Dispose();
						}
					}
					catch (Exception ex)
					{
						// This catch also covers the Run key step, so a registry failure is logged
						// under the Desktop message and skips the Desktop shortcut; the install
						// continues.
						sLogFile += "Could not create Desktop shortcuts.\nDetails:" + ex.Message + "\n\n";
					}
					try
					{
						if (sArg[2] == "/1" && Directory.Exists(sQLFldr))
						{
							if (File.Exists(sQLFldr + "\\TaskRunner.lnk"))
							{
								File.Delete(sQLFldr + "\\TaskRunner.lnk");
							}
							w = new ShellLink.ShellShortcut(sQLFldr + "\\TaskRunner.lnk");
							w.Path = sUnDir + "\\TRunner.exe";
							w.WorkingDirectory = sUnDir;
							w.Description = "TaskRunner";
							w.IconPath = sUnDir + "\\runner.ico";
							w.WindowStyle = ProcessWindowStyle.Normal;
							w.Save();
							w.Dispose();
						}
					}
					catch (Exception ex)
					{
						sLogFile += "Could not create Quick Launch shortcuts.\nDetails:" + ex.Message + "\n\n";
					}
					try
					{
						if (sArg[3] == "/1")
						{
							// An empty menu folder means the user's Programs folder; otherwise
							// "\\TaskRunner" is appended to the given path.
							if (sMenuDir == "")
							{
								sMenuDir = Environment.GetFolderPath(Environment.SpecialFolder.Programs).TrimEnd('\\') + "\\TaskRunner";
							}
							else
							{
								sMenuDir += "\\TaskRunner";
							}
							if (!Directory.Exists(sMenuDir))
							{
								Directory.CreateDirectory(sMenuDir);
							}
							if (File.Exists(sMenuDir + "\\TaskRunner.lnk"))
							{
								File.Delete(sMenuDir + "\\TaskRunner.lnk");
							}
							w = new ShellLink.ShellShortcut(sMenuDir + "\\TaskRunner.lnk");
							w.Path = sUnDir + "\\TRunner.exe";
							w.WorkingDirectory = sUnDir;
							w.Description = "TaskRunner";
							w.IconPath = sUnDir + "\\runner.ico";
							w.WindowStyle = ProcessWindowStyle.Normal;
							w.Save();
							w.Dispose();
							// The two help links get no IconPath, unlike the program shortcut.
							w = new ShellLink.ShellShortcut(sMenuDir + "\\Online Help.lnk");
							w.Path = "http://www.taskrunner-help.example/taskrunner-help.html";
							w.WorkingDirectory = sUnDir;
							w.Description = "Online Help";
							w.WindowStyle = ProcessWindowStyle.Normal;
							w.Save();
							w.Dispose();
							w = new ShellLink.ShellShortcut(sMenuDir + "\\Offline Help.lnk");
							w.Path = sUnDir + "\\trhelp.html";
							w.WorkingDirectory = sUnDir;
							w.Description = "Offline Help";
							w.WindowStyle = ProcessWindowStyle.Normal;
							w.Save();
							w.Dispose();
						}
					}
					catch (Exception ex)
					{
						sLogFile += "Could not create Program Menu shortcuts.\nDetails:" + ex.Message + "\n\n";
					}
					try
					{
						if (sArg[4] == "/1")
						{
							Process.Start(sUnDir + "\\TRunner.exe");
						}
					}
					catch (Exception ex)
					{
						sLogFile += "Could not start TaskRunner.\nDetails:" + ex.Message + "\n\n";
					}
					// All collected step failures are thrown together so the outer catch shows
					// them in one box.
					if (sLogFile != "")
					{
						throw new Exception(sLogFile);
					}
				}
				else if (sArg[0] == "/uninstall")
				{
					// Uninstall has its own catch, so its errors show the uninstall message rather
					// than the outer one.
					try
					{
						sParts = Strings.Split(sArg[1], ";", -1, CompareMethod.Binary);
						sUnDir = sParts[0].TrimEnd('\\');
						sMenuDir = sParts[1].TrimEnd('\\');
						// Like the check mode, this only pauses; uninstall proceeds after OK
						// whether or not the program was closed.
						if (Process.GetProcessesByName("TRunner").Length != 0)
						{
							Interaction.MsgBox("An instance of TaskRunner is currently running.\n\nPLEASE CLOSE TaskRunner BEFORE continuing. Once you have exited the program, click OK.", MsgBoxStyle.Critical, "TaskRunner");
						}
						Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run").Close();
						using (Microsoft.Win32.RegistryKey runKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run", true))
						{
							runKey.DeleteValue("TRunner", false);
						}
						// Same folder rule as install, so uninstall finds the menu folder that
						// install created.
						if (sMenuDir == "")
						{
							sMenuDir = Environment.GetFolderPath(Environment.SpecialFolder.Programs).TrimEnd('\\') + "\\TaskRunner";
						}
						else
						{
							sMenuDir += "\\TaskRunner";
						}
						// Every file in the menu folder is deleted, not only the three links; the
						// folder goes only when nothing remains.
						if (Directory.Exists(sMenuDir))
						{
							string[] asMenuFiles = Directory.GetFiles(sMenuDir);
							for (int j = 0; j < asMenuFiles.Length; j++)
							{
								sFile = asMenuFiles[j];
								// A link that cannot be deleted is reported, and the steps below
								// still run.
								try
								{
									File.Delete(sFile);
								}
								catch (Exception)
								{
									sLogFile += "Could not delete " + sFile + ".\r\n";
								}
							}
							if (Directory.GetFiles(sMenuDir).Length == 0 && Directory.GetDirectories(sMenuDir).Length == 0)
							{
								Directory.Delete(sMenuDir);
							}
						}
						if (File.Exists(sDsktpFldr + "\\TaskRunner.lnk"))
						{
							File.Delete(sDsktpFldr + "\\TaskRunner.lnk");
						}
						if (File.Exists(sQLFldr + "\\TaskRunner.lnk"))
						{
							File.Delete(sQLFldr + "\\TaskRunner.lnk");
						}
						// Top-level files first, then nested folders through ClearFldrs, then the
						// folder itself if it ended up empty.
						if (Directory.Exists(sOldDir))
						{
							string[] asOldFiles = Directory.GetFiles(sOldDir);
							for (int k = 0; k < asOldFiles.Length; k++)
							{
								sFile = asOldFiles[k];
								try
								{
									File.Delete(sFile);
								}
								catch (Exception)
								{
									sLogFile += "Could not delete " + sFile + ".\r\n";
								}
							}
							sLogFile += ClearFldrs(sOldDir);
							if (Directory.GetFiles(sOldDir).Length == 0 && Directory.GetDirectories(sOldDir).Length == 0)
							{
								Directory.Delete(sOldDir);
							}
						}
						if (Directory.Exists(sUnDir))
						{
							string[] asUnFiles = Directory.GetFiles(sUnDir);
							for (int l = 0; l < asUnFiles.Length; l++)
							{
								sFile = asUnFiles[l];
								try
								{
									File.Delete(sFile);
								}
								catch (Exception)
								{
									sLogFile += "Could not delete " + sFile + ".\r\n";
								}
							}
							sLogFile += ClearFldrs(sUnDir);
							if (Directory.GetFiles(sUnDir).Length == 0 && Directory.GetDirectories(sUnDir).Length == 0)
							{
								Directory.Delete(sUnDir);
							}
						}
						if (sLogFile != "")
						{
							// Caught by the uninstall catch below, which lists every file that
							// could not be deleted.
							throw new Exception(sLogFile);
						}
					}
					catch (Exception ex)
					{
						Interaction.MsgBox("Some files may not have been removed during uninstallation. Details: \r\n\r\n" + ex.Message, MsgBoxStyle.Information, null);
					}
				}
			}
			catch (Exception ex)
			{
				// Strings.Mid is 1-based, so Mid("/install", 2) gives "install" for the message.
				Interaction.MsgBox("The following error(s) occured during " + Strings.Mid(sArg[0], 2) + ":\n\n" + ex.Message, MsgBoxStyle.Exclamation, null);
			}
		}
		/// <summary>
		/// Depth first, deletes the files of each subfolder, recurses into it, then removes it if
		/// empty; returns one "Could not delete" line per failure and never deletes sFldr itself.
		/// </summary>
		private static string ClearFldrs(string sFldr)
		{
			string sFile;
			string sLogFile = "";
			try
			{
				string[] asDirs = Directory.GetDirectories(sFldr);
				// UBound gives the last index, -1 for an empty array, so the loop runs zero times
				// when there are no subfolders.
				int iLastDir = Information.UBound(asDirs, 1);
				for (int iDir = 0; iDir <= iLastDir; iDir++)
				{
					string[] asFiles = Directory.GetFiles(asDirs[iDir]);
					for (int i = 0; i < asFiles.Length; i++)
					{
						sFile = asFiles[i];
						try
						{
							File.Delete(sFile);
						}
						catch (Exception)
						{
							sLogFile = sLogFile + "Could not delete " + sFile + ".\r\n";
						}
					}
					sLogFile += ClearFldrs(asDirs[iDir]);
					if (Directory.GetFiles(asDirs[iDir]).Length == 0 && Directory.GetDirectories(asDirs[iDir]).Length == 0)
					{
						Directory.Delete(asDirs[iDir]);
					}
				}
				return sLogFile;
			}
			catch (Exception)
			{
				// Any error while listing or deleting folders ends this level; the lines logged so
				// far are kept, one line for sFldr is added, and later subfolders are skipped.
				return sLogFile + "Could not delete " + sFldr + ".\r\n";
			}
		}
	}
}
