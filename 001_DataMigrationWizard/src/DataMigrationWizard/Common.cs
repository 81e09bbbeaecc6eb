using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace DataMigrationWizard
{
	/// <summary>The kinds of source database; the numbers are those of the -type option.</summary>
	public enum MigrationType
	{
		VistaDB = 0,
		SQL = 1,
		Access = 2,
		SqlServerCe = 3
	}

	/// <summary>Progress of a schema load: a negative process is a failure, (100, "Ready") success.</summary>
	public delegate void ThreadCallBack(int process, string text);
	public delegate void ShowProcessDelegate(int progress);
	public delegate void ShowStatusDelegate(string text);
	public delegate void AddObjectToListViewDelegate();
	public delegate void SetButtonProperyDelegate(Button button, bool enable);
	public delegate void AddMessageDelegate(string message);
	public delegate void ProgressBarDelegate(int percents);
	public delegate void ProgressStatusDelegate(string status);

	/// <summary>A step of the wizard, hosted by MainForm.</summary>
	public interface IPage
	{
		string OperationName { get; }
		string StepName { get; }
		bool IsNextEnabled { get; }
		bool IsBackEnabled { get; }
		bool IsFinishEnabled { get; }
		bool IsCancelEnabled { get; }
		void InitPage();
	}

	/// <summary>
	/// A console for this windowed program: the one of the terminal it was started from, else a new
	/// one (Windows). Where there is no such call the output already goes to the terminal.
	/// </summary>
	public static class OutputConsole
	{
		[DllImport("kernel32.dll")]
		private static extern bool AttachConsole(int processId);
		[DllImport("kernel32.dll")]
		private static extern bool AllocConsole();
		[DllImport("kernel32.dll")]
		private static extern bool FreeConsole();

		public static void CreateConsole()
		{
			try
			{
				if (!AttachConsole(-1)) AllocConsole();
			}
			catch (DllNotFoundException)
			{
			}
			catch (EntryPointNotFoundException)
			{
			}
		}

		public static void ReleaseConsole()
		{
			Console.Out.Flush();
			try
			{
				FreeConsole();
			}
			catch (DllNotFoundException)
			{
			}
			catch (EntryPointNotFoundException)
			{
			}
		}
	}
}
