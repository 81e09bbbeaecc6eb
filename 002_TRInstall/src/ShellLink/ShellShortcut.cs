using System;
using System.Diagnostics;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace TRInstall.ShellLink
{
	/// <summary>
	/// A shell link (.lnk) file. The properties are kept until Save, which hands them to the
	/// shell's link object from "WScript.Shell" CreateShortcut (late-bound) and saves it.
	/// </summary>
	public class ShellShortcut : IDisposable
	{
		private object m_Link;
		public string Path { get; set; }
		public string WorkingDirectory { get; set; }
		public string Description { get; set; }
		public string IconPath { get; set; }
		public ProcessWindowStyle WindowStyle { get; set; }

		public ShellShortcut(string linkFile)
		{
			object shell = Interaction.CreateObject("WScript.Shell", "");
			m_Link = NewLateBinding.LateGet(shell, null, "CreateShortcut", new object[] { linkFile }, null, null, null);
		}

		public void Save()
		{
			// The shell's window styles: 1 normal, 3 maximized, 7 minimized.
			int style = WindowStyle == ProcessWindowStyle.Maximized ? 3 : (WindowStyle == ProcessWindowStyle.Minimized ? 7 : 1);
			NewLateBinding.LateSet(m_Link, null, "TargetPath", new object[] { Path }, null, null);
			NewLateBinding.LateSet(m_Link, null, "WorkingDirectory", new object[] { WorkingDirectory }, null, null);
			NewLateBinding.LateSet(m_Link, null, "Description", new object[] { Description }, null, null);
			if (!string.IsNullOrEmpty(IconPath))
			{
				NewLateBinding.LateSet(m_Link, null, "IconLocation", new object[] { IconPath + ",0" }, null, null);
			}
			NewLateBinding.LateSet(m_Link, null, "WindowStyle", new object[] { style }, null, null);
			NewLateBinding.LateCall(m_Link, null, "Save", new object[0], null, null, null, true);
		}

		public void Dispose()
		{
			m_Link = null;
		}
	}
}
