/*
 * Holds process-wide state and helpers: the log file, the program INI file and one shared transfer
 * wrapper, all created when the class is first used. It also builds the version string and
 * resolves the update server address from the INI file, with a fallback. It asks the update agent
 * whether a newer version exists, and it logs errors while showing them to the user.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.Reflection;
using WebSrvc;

namespace Javelin
{
	/// <summary>
	/// Summary description for Global.
	/// </summary>
	public class Global
	{
		public Global()
		{
		}

		#region Misc Variables
		#region delegates, etc
		public delegate void DisplayErrorDel(string message, string heading, System.Exception ex);
		#endregion

		/// <summary>
		/// Both paths are built on the application's base directory rather than the current
		/// directory, so they stay the same when the working directory changes.
		/// </summary>
		public static SharedCode.LogFile logFile = new SharedCode.LogFile(
			AppDomain.CurrentDomain.BaseDirectory + "logs\\logfile.txt");
		public static SharedCode.IniFile iniFile = new SharedCode.IniFile(
			AppDomain.CurrentDomain.BaseDirectory + "program.ini");
		public static TransWrapper GlobalTransWrapper = new TransWrapper();

		public static string AppVersion
		{
			get
			{
				return Convert.ToString(
					FileVersionInfo.GetVersionInfo(
					Assembly.GetExecutingAssembly().Location).FileMajorPart) +
					"." +
					Convert.ToString(
					FileVersionInfo.GetVersionInfo(
					Assembly.GetExecutingAssembly().Location).FileMinorPart) +
					"." +
					Convert.ToString(
					FileVersionInfo.GetVersionInfo(
					Assembly.GetExecutingAssembly().Location).FileBuildPart);
			}
		}
		#endregion

        #region Properties

        // URL of cluster site that we need to connect with to check for updates.
        public static string JezebelClusterURL
        {
            get
            {
                string theURL = iniFile.getIniParameter("Cluster", "JezebelClusterURL");
                // An INI value that is missing or empty falls back to the built-in address.
                if(theURL == null || theURL == "")
                    theURL = "http://cluster.ixnelia.example/cluster/";
                return theURL;
            }
        }
        #endregion

        #region Update Checking
        public static bool IsUpdateAvailable()
		{
			try
			{
                Console.WriteLine("IsUpdateAvailable? " + Application.ProductName + ", " + AppVersion + ", " + JezebelClusterURL);
                // Get new update information from cluster.
                if(SharedCode.UpdateAgentUtil.isPatchAvailable(Application.ProductName, AppVersion, JezebelClusterURL))
				    return true;
                return false;
			}
			catch(Exception ex)
			{
				// Any failure while checking is logged and read as no update, so callers carry on
				// as if none were available.
				logFile.logEvent("Error while checking for updates. " + ex.ToString(), SharedCode.LogFile.LogLevel.Essential);
				return false;
			}
		}
		public static DialogResult ShowUpdateNotice()
		{
			return MessageBox.Show("An update for Javelin is available. Do you want to update the application now?",
				"Update Available", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1);
		}


		#endregion
		#region Essential Logging, Error Handling
		public static void LogEssential(string text)
		{
			logFile.logEvent(text, SharedCode.LogFile.LogLevel.Essential);
		}
		public static void LogVerbose(string text)
		{
			logFile.logEvent(text, SharedCode.LogFile.LogLevel.Verbose);
		}
        public static void DisplayError(string message, string heading, Exception ex)
        {
            // The log gets heading, message and full exception text, while the user sees only the
            // message and heading.
            LogEssential(heading + ":: " + message + ":: " + ex.ToString());
            MessageBox.Show(message, heading, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        #endregion
    }
}
