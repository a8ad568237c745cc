/*
 * Entry point: shows the splash form modally to run startup and opens the main form only when it
 * returns OK; otherwise it reports a fatal error and exits.
 */
using System;
using System.Windows.Forms;
using SharedCode;
using System.Threading;

namespace Javelin
{
	/// <summary>
	/// Summary description for Javelin.
	/// </summary>
	public class JavelinClient
	{
		public JavelinClient()
		{ }

		private static bool InitApp() 
		{ 
			Form mySplash = new FormSplash();
			DialogResult result = mySplash.ShowDialog();
			if(result == DialogResult.OK )
				return true;
			else
				return false;
		}

		/// <summary>
		/// Windows Forms needs a single-threaded apartment on the UI thread.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			Thread.CurrentThread.Name = "Main";
			Application.EnableVisualStyles(); 
			if(!InitApp())
				MessageBox.Show("Unable to Initialize Application. Fatal Error. The app will now exit.");
			else
			{
				Form theForm = new FormMain(); 
				Application.Run(theForm); 
			}
		}
	}
}
