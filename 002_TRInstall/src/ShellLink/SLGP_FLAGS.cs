/*
 * Declares combinable bit flags, one distinct bit each, for reading a shell link's path.
 */
using System;
namespace TRInstall.ShellLink
{
	[Flags]
	public enum SLGP_FLAGS
	{
		SLGP_SHORTPATH = 0x1,
		SLGP_UNCPRIORITY = 0x2,
		SLGP_RAWPATH = 0x4
	}
}
