// Stand-in for UpdateAgent.exe, the separate program that installs updates, which this machine
// lacks. Run with no argument it stores its own folder under
// HKLM\SOFTWARE\IxneLia\UpdateAgent\Installation (Directory), as installing it would. Run with a
// product name, as FormSplash does when the user accepts an update, it writes that name as a line
// of started.txt beside it.
using System;
using System.IO;

namespace UpdateAgent
{
	public class UpdateAgent
	{
		static void Main(string[] args)
		{
			// SharedCode.dll lies beside this program, so its folder is the one registered.
			SharedCode.UpdateAgentUtil.registerApplication("UpdateAgent", "1.0.0");
			if(args.Length > 0)
				File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "started.txt"), args[0] + "\n");
		}
	}
}
