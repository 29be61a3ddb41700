/*
 * Stores one command-line value in the CALLARO_Lock environment variable, at machine scope when
 * the current Windows principal is in the Administrators role and at user scope otherwise. Main
 * checks the argument count, picks the scope through CurrentUserHasAdminPrivileges, and writes any
 * failure to the console instead of rethrowing.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;

namespace FendeZa
{
	[global::Microsoft.VisualBasic.CompilerServices.StandardModule()]
	internal sealed class Module1
	{
		[STAThread()]
		public static void Main()
		{
			var args = Environment.GetCommandLineArgs();
			// GetCommandLineArgs puts the executable path at index 0, so 2 means exactly one user
			// argument: "prog.exe X" stores X.
			if (args.Length == 2)
			{
				try
				{
					if (CurrentUserHasAdminPrivileges())
					{
						Console.WriteLine("setting machine environment-variable: 'CALLARO_Lock'=SoftLock");
						Environment.SetEnvironmentVariable("CALLARO_Lock", args[1], global::System.EnvironmentVariableTarget.Machine);
					}
					else
					{
						Console.WriteLine("setting user environment-variable: 'CALLARO_Lock'=SoftLock");
						Environment.SetEnvironmentVariable("CALLARO_Lock", args[1], global::System.EnvironmentVariableTarget.User);
					};
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					Console.Error.WriteLine("ERROR: failed to set environment-variable!");
					Console.WriteLine(ex.ToString());
					ProjectData.ClearProjectError();
				}
			}
			else
			{
				Console.Error.WriteLine("ERROR: invalid number of arguments!");
				Console.Error.WriteLine("Type 'CreateShortcut help' to view usage!");
			}
		}
		private static bool CurrentUserHasAdminPrivileges()
		{
			// A principal that is not a WindowsPrincipal yields false, which selects user scope.
			return My.MyProject.User.CurrentPrincipal is System.Security.Principal.WindowsPrincipal && ((System.Security.Principal.WindowsPrincipal)My.MyProject.User.CurrentPrincipal).IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator);
		}
	}
}
