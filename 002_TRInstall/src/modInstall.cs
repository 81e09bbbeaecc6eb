using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.FileIO;
namespace TRInstall
{
	/// <summary>
	/// Entry point for the setup helper. The first argument picks the mode: /trrunchk, /install or
	/// /uninstall. Any other value does nothing.
	/// </summary>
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
				// With no arguments, sArg[0] throws IndexOutOfRangeException, and the outer catch
				// then fails again when it reads sArg[0] for its message.
				if (Operators.CompareString(sArg[0], "/trrunchk", false) == 0)
				{
					try
					{
						if (Process.GetProcessesByName("TRunner").Length != 0)
						{
							// The box only warns. Once OK is clicked the check returns without
							// looking again, so TRunner may still be running.
							Interaction.MsgBox("An instance of TaskRunner is currently running.\n\nPLEASE CLOSE TaskRunner BEFORE continuing. Once you have exited the program, click OK.", MsgBoxStyle.Critical, "TaskRunner");
						}
						return;
					}
					catch (Exception exc)
					{
						ProjectData.SetProjectError(exc);
						Exception ex4 = exc;
						Interaction.MsgBox("Please make sure that no other instances of TaskRunner are running before continuing with this installation.", MsgBoxStyle.Information, null);
						ProjectData.ClearProjectError();
						return;
					}
				}
				string s1 = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
				string bcs1 = s1.TrimEnd("\\".ToCharArray());
				string s2 = bcs1;
				string s3 = s2 + "\\TaskRunner";
				string sOldDir = s3;
				string s4 = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);
				string bcs2 = s4.TrimEnd("\\".ToCharArray());
				string s5 = bcs2;
				string sDsktpFldr = s5;
				string s6 = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
				string bcs3 = s6.TrimEnd("\\".ToCharArray());
				string s7 = bcs3;
				string s8 = s7 + "\\Microsoft\\Internet Explorer\\Quick Launch";
				string sQLFldr = s8;
				if (Operators.CompareString(sArg[0], "/install", false) == 0)
				{
					// sArg[5] holds "installDir;menuDir". With no ';' in it, sParts[1] throws and
					// the outer catch reports the error. A trailing backslash is trimmed from each
					// part before "\\name" is appended.
					sParts = Strings.Split(sArg[5], ";", -1, CompareMethod.Binary);
					string s9 = sParts[0].ToString();
					string bcs4 = s9.TrimEnd("\\".ToCharArray());
					string s10 = bcs4;
					sUnDir = s10;
					string s11 = sParts[1].ToString();
					string bcs5 = s11.TrimEnd("\\".ToCharArray());
					string s12 = bcs5;
					sMenuDir = s12;
					// Migration runs only when an old .vdb exists and no .vdb3 exists yet, so
					// running install again never overwrites migrated data. The process is awaited
					// so the old .vdb is not deleted by the cleanup below while it is still being
					// read, and a failed migration stops the install with the old .vdb kept.
					if (File.Exists(sUnDir + "\\TRunner.vdb") & !File.Exists(sUnDir + "\\TRunner.vdb3"))
					{
						string sMigration = sUnDir + "\\DMW\\DataMigrationWizard.exe";
						p = Process.Start(sMigration, "/silent /source \"" + sUnDir + "\\TRunner.vdb\" /destination \"" + sUnDir + "\\TRunner.vdb3\"");
						p.WaitForExit();
						bool bMigrated = p.ExitCode == 0 & File.Exists(sUnDir + "\\TRunner.vdb3");
						p.Dispose();
						if (!bMigrated)
						{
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
								// Removes old data files, the old DB dll and this installer's own
								// exe. The extension checks are case-sensitive, but the file names
								// are lowercased before they are compared. TRunner.vdb3 survives
								// because its extension is ".vdb3".
								if (Operators.CompareString(Path.GetExtension(sFile), ".vdb", false) == 0 | Operators.CompareString(Path.GetExtension(sFile), ".vdc", false) == 0 | Operators.CompareString(Path.GetExtension(sFile), ".dat", false) == 0 | Operators.CompareString(Strings.LCase(Path.GetFileName(sFile)), "trunner.cfg", false) == 0 | Operators.CompareString(Strings.LCase(Path.GetFileName(sFile)), "trunner.data", false) == 0 | Operators.CompareString(Strings.LCase(Path.GetFileName(sFile)), "trunner.backup", false) == 0 | Operators.CompareString(Strings.LCase(Path.GetFileName(sFile)), "trunner.log", false) == 0 | Operators.CompareString(Strings.LCase(Path.GetFileName(sFile)), "vistadb20.dll", false) == 0 | Operators.CompareString(Strings.LCase(Path.GetFileName(sFile)), "trinstall.exe", false) == 0)
									File.Delete(sFile);
							}
							catch (Exception exc2)
							{
								ProjectData.SetProjectError(exc2);
								Exception ex5 = exc2;
								ProjectData.ClearProjectError();
							}
						}
					}
					// The migration tool is deleted only after it has finished (see WaitForExit
					// above).
					if (Directory.Exists(sUnDir + "\\DMW"))
					{
						My.MyProject.Computer.FileSystem.DeleteDirectory(sUnDir + "\\DMW", DeleteDirectoryOption.DeleteAllContents);
					}
					try
					{
						// CreateSubKey makes sure the Run key exists, so the OpenSubKey call
						// after it does not return null.
						Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run").Close();
						// Deleting the value and then setting it again leaves exactly one entry
						// that points at the current install folder.
						using (Microsoft.Win32.RegistryKey runKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run", true))
						{
							runKey.DeleteValue("TRunner", false);
							runKey.SetValue("TRunner", "\"" + sUnDir + "\\TRunner.exe\"");
						}
						// sArg[1] to sArg[4] are "/1" to turn on desktop, quick launch, program
						// menu and launch-after-install, in that order.
						if (Operators.CompareString(sArg[1], "/1", false) == 0 && Directory.Exists(sDsktpFldr))
						{
							if (File.Exists(sDsktpFldr + "\\TaskRunner.lnk"))
							{
								File.Delete(sDsktpFldr + "\\TaskRunner.lnk");
							}
							w = new ShellLink.ShellShortcut(sDsktpFldr + "\\TaskRunner.lnk");
							ShellLink.ShellShortcut desktopLink = w;
							desktopLink.Path = sUnDir + "\\TRunner.exe";
							desktopLink.WorkingDirectory = sUnDir;
							desktopLink.Description = "TaskRunner";
							desktopLink.IconPath = sUnDir + "\\runner.ico";
							desktopLink.WindowStyle = ProcessWindowStyle.Normal;
							desktopLink.Save();
							desktopLink = null;
							w.Dispose();
						}
					}
					catch (Exception exc3)
					{
						ProjectData.SetProjectError(exc3);
						Exception ex6 = exc3;
						// This try also covers the Run-key registration, so a registry failure is
						// logged as a desktop shortcut failure.
						sLogFile += "Could not create Desktop shortcuts.\nDetails:" + ex6.Message + "\n\n";
						ProjectData.ClearProjectError();
					}
					try
					{
						if (Operators.CompareString(sArg[2], "/1", false) == 0 && Directory.Exists(sQLFldr))
						{
							if (File.Exists(sQLFldr + "\\TaskRunner.lnk"))
							{
								File.Delete(sQLFldr + "\\TaskRunner.lnk");
							}
							w = new ShellLink.ShellShortcut(sQLFldr + "\\TaskRunner.lnk");
							ShellLink.ShellShortcut quickLaunchLink = w;
							quickLaunchLink.Path = sUnDir + "\\TRunner.exe";
							quickLaunchLink.WorkingDirectory = sUnDir;
							quickLaunchLink.Description = "TaskRunner";
							quickLaunchLink.IconPath = sUnDir + "\\runner.ico";
							quickLaunchLink.WindowStyle = ProcessWindowStyle.Normal;
							quickLaunchLink.Save();
							quickLaunchLink = null;
							w.Dispose();
						}
					}
					catch (Exception exc4)
					{
						ProjectData.SetProjectError(exc4);
						Exception ex7 = exc4;
						sLogFile += "Could not create Quick Launch shortcuts.\nDetails:" + ex7.Message + "\n\n";
						ProjectData.ClearProjectError();
					}
					try
					{
						if (Operators.CompareString(sArg[3], "/1", false) == 0)
						{
							// An empty menu folder part falls back to the user's Programs menu. In
							// both cases a "TaskRunner" subfolder is used.
							if (Operators.CompareString(sMenuDir, "", false) == 0)
							{
								string s13 = Environment.GetFolderPath(Environment.SpecialFolder.Programs);
								string bcs7 = s13.TrimEnd("\\".ToCharArray());
								string s14 = bcs7;
								sMenuDir = s14 + "\\TaskRunner";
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
							ShellLink.ShellShortcut menuLink = w;
							menuLink.Path = sUnDir + "\\TRunner.exe";
							menuLink.WorkingDirectory = sUnDir;
							menuLink.Description = "TaskRunner";
							menuLink.IconPath = sUnDir + "\\runner.ico";
							menuLink.WindowStyle = ProcessWindowStyle.Normal;
							menuLink.Save();
							menuLink = null;
							// The same w is disposed and then given a new shortcut, so each of the
							// three links owns its own instance.
							w.Dispose();
							w = new ShellLink.ShellShortcut(sMenuDir + "\\Online Help.lnk");
							ShellLink.ShellShortcut onlineHelpLink = w;
							// The help link points at a URL rather than a file, so
							// WorkingDirectory does not matter to it.
							onlineHelpLink.Path = "http://www.taskrunner-help.example/taskrunner-help.html";
							onlineHelpLink.WorkingDirectory = sUnDir;
							onlineHelpLink.Description = "Online Help";
							onlineHelpLink.WindowStyle = ProcessWindowStyle.Normal;
							onlineHelpLink.Save();
							onlineHelpLink = null;
							w.Dispose();
							w = new ShellLink.ShellShortcut(sMenuDir + "\\Offline Help.lnk");
							ShellLink.ShellShortcut offlineHelpLink = w;
							offlineHelpLink.Path = sUnDir + "\\trhelp.html";
							offlineHelpLink.WorkingDirectory = sUnDir;
							offlineHelpLink.Description = "Offline Help";
							offlineHelpLink.WindowStyle = ProcessWindowStyle.Normal;
							offlineHelpLink.Save();
							offlineHelpLink = null;
							w.Dispose();
						}
					}
					catch (Exception exc5)
					{
						ProjectData.SetProjectError(exc5);
						Exception ex8 = exc5;
						sLogFile += "Could not create Program Menu shortcuts.\nDetails:" + ex8.Message + "\n\n";
						ProjectData.ClearProjectError();
					}
					try
					{
						if (Operators.CompareString(sArg[4], "/1", false) == 0)
						{
							Process.Start(sUnDir + "\\TRunner.exe");
						}
					}
					catch (Exception exc6)
					{
						ProjectData.SetProjectError(exc6);
						Exception ex9 = exc6;
						sLogFile += "Could not start TaskRunner.\nDetails:" + ex9.Message + "\n\n";
						ProjectData.ClearProjectError();
					}
					// Collected failures are rethrown as one exception, and the outer catch shows
					// them in a single message box.
					if (Operators.CompareString(sLogFile, "", false) != 0)
					{
						throw new Exception(sLogFile);
					}
				}
				else if (Operators.CompareString(sArg[0], "/uninstall", false) == 0)
				{
					try
					{
						// The argument uses the same "installDir;menuDir" format as install, but
						// here it comes from sArg[1].
						sParts = Strings.Split(sArg[1], ";", -1, CompareMethod.Binary);
						string s15 = sParts[0].ToString();
						string bcs11 = s15.TrimEnd("\\".ToCharArray());
						string s16 = bcs11;
						sUnDir = s16;
						string s17 = sParts[1].ToString();
						string bcs12 = s17.TrimEnd("\\".ToCharArray());
						string s18 = bcs12;
						sMenuDir = s18;
						if (Process.GetProcessesByName("TRunner").Length != 0)
						{
							Interaction.MsgBox("An instance of TaskRunner is currently running.\n\nPLEASE CLOSE TaskRunner BEFORE continuing. Once you have exited the program, click OK.", MsgBoxStyle.Critical, "TaskRunner");
						}
						Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run").Close();
						using (Microsoft.Win32.RegistryKey runKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run", true))
						{
							runKey.DeleteValue("TRunner", false);
						}
						// The menu folder must be worked out exactly as install does it, or the
						// shortcuts would be left behind.
						if (Operators.CompareString(sMenuDir, "", false) == 0)
						{
							string s19 = Environment.GetFolderPath(Environment.SpecialFolder.Programs);
							string bcs13 = s19.TrimEnd("\\".ToCharArray());
							string s20 = bcs13;
							sMenuDir = s20 + "\\TaskRunner";
						}
						else
						{
							sMenuDir += "\\TaskRunner";
						}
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
								catch (Exception exc11)
								{
									ProjectData.SetProjectError(exc11);
									sLogFile += "Could not delete " + sFile + ".\r\n";
									ProjectData.ClearProjectError();
								}
							}
							// The folder is removed only when empty, so a subfolder that someone
							// added keeps it in place.
							if (Directory.GetFiles(sMenuDir).Length == 0 & Directory.GetDirectories(sMenuDir).Length == 0)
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
						// sOldDir is %AppData%\TaskRunner. Its files and subfolders are all
						// removed, not just the known names.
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
								catch (Exception exc7)
								{
									ProjectData.SetProjectError(exc7);
									Exception ex10 = exc7;
									sLogFile += "Could not delete " + sFile + ".\r\n";
									ProjectData.ClearProjectError();
								}
							}
							// ClearFldrs handles the subfolders. The files at the top level were
							// already deleted above.
							sLogFile += ClearFldrs(sOldDir);
							if (Directory.GetFiles(sOldDir).Length == 0 & Directory.GetDirectories(sOldDir).Length == 0)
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
								catch (Exception exc8)
								{
									ProjectData.SetProjectError(exc8);
									Exception ex11 = exc8;
									sLogFile += "Could not delete " + sFile + ".\r\n";
									ProjectData.ClearProjectError();
								}
							}
							sLogFile += ClearFldrs(sUnDir);
							if (Directory.GetFiles(sUnDir).Length == 0 & Directory.GetDirectories(sUnDir).Length == 0)
							{
								Directory.Delete(sUnDir);
							}
						}
						// Any failed deletion turns into a thrown exception, which the catch below
						// shows as an information message.
						if (Operators.CompareString(sLogFile, "", false) != 0)
						{
							throw new Exception(sLogFile);
						}
					}
					catch (Exception exc9)
					{
						ProjectData.SetProjectError(exc9);
						Exception ex12 = exc9;
						Interaction.MsgBox("Some files may not have been removed during uninstallation. Details: \r\n\r\n" + ex12.Message, MsgBoxStyle.Information, null);
						ProjectData.ClearProjectError();
					}
				}
			}
			catch (Exception exc10)
			{
				ProjectData.SetProjectError(exc10);
				Exception ex13 = exc10;
				// Mid(sArg[0], 2) drops the leading '/'. For example, "/install" reads as
				// "install".
				Interaction.MsgBox("The following error(s) occured during " + Strings.Mid(sArg[0], 2) + ":\n\n" + ex13.Message, MsgBoxStyle.Exclamation, null);
				ProjectData.ClearProjectError();
			}
		}
		/// <summary>
		/// Depth-first delete of every file and subfolder under sFldr, leaving sFldr itself in
		/// place. It returns CRLF-terminated lines that name each item it could not delete. An
		/// empty string means everything succeeded.
		/// </summary>
		private static string ClearFldrs(string sFldr)
		{
			string s;
			string s2;
			string sLogFile = "";
			try
			{
				string[] asDirs = Directory.GetDirectories(sFldr);
				int num = 0;
				// UBound of an empty array is -1, so a folder with no subfolders does not enter
				// the loop.
				int num2 = Information.UBound(asDirs, 1);
				for (int iDir = num; iDir <= num2; iDir++)
				{
					string[] asFiles = Directory.GetFiles(asDirs[iDir]);
					for (int i = 0; i < asFiles.Length; i++)
					{
						s2 = asFiles[i];
						try
						{
							File.Delete(s2);
						}
						catch (Exception exc)
						{
							ProjectData.SetProjectError(exc);
							Exception ex = exc;
							sLogFile = sLogFile + "Could not delete " + s2 + ".\r\n";
							ProjectData.ClearProjectError();
						}
					}
					// Recursion clears the children first, so the emptiness check on the next line
					// can succeed.
					sLogFile += ClearFldrs(asDirs[iDir]);
					if (Directory.GetFiles(asDirs[iDir]).Length == 0 & Directory.GetDirectories(asDirs[iDir]).Length == 0)
					{
						Directory.Delete(asDirs[iDir]);
					}
				}
				s = sLogFile;
			}
			catch (Exception exc2)
			{
				ProjectData.SetProjectError(exc2);
				Exception ex2 = exc2;
				// A failure to list or delete stops the rest of this level. The path is logged,
				// but what was already logged at this level is kept.
				s = sLogFile + "Could not delete " + sFldr + ".\r\n";
				ProjectData.ClearProjectError();
			}
			
			return s;
		}
	}
}
