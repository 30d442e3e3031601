/*
 * Declares the shared log file name as a module-level constant for the project.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace VTRSITLB100
{
	[StandardModule]
	internal sealed class modMain
	{
		public const string LOGFILE = "VelmeVik.log";
	}
}
