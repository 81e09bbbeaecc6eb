// Stand-in for the Windows Script Host shell object ("WScript.Shell", COM, Windows only): only the
// members TRInstall's ShellShortcut calls. A shortcut is saved as a plain text file of key=value lines.
using System.IO;
using System.Runtime.InteropServices;
namespace WScriptShell
{
	[ProgId("WScript.Shell")]
	public class WshShell
	{
		public WshShortcut CreateShortcut(string path)
		{
			return new WshShortcut(path);
		}
	}

	public class WshShortcut
	{
		private readonly string m_Path;
		public string TargetPath { get; set; }
		public string WorkingDirectory { get; set; }
		public string Description { get; set; }
		public string IconLocation { get; set; }
		public int WindowStyle { get; set; }

		public WshShortcut(string path)
		{
			m_Path = path;
		}

		public void Save()
		{
			File.WriteAllText(m_Path, "TargetPath=" + TargetPath + "\nWorkingDirectory=" + WorkingDirectory
				+ "\nDescription=" + Description + "\nIconLocation=" + IconLocation + "\nWindowStyle=" + WindowStyle + "\n");
		}
	}
}
