using Microsoft.VisualBasic.Devices;
namespace TRInstall.My
{
	/// <summary>
	/// The My.Computer object that modInstall uses, served by the Visual Basic runtime.
	/// </summary>
	internal static class MyProject
	{
		private static readonly Computer m_Computer = new Computer();
		internal static Computer Computer
		{
			get { return m_Computer; }
		}
	}
}
