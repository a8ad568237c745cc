/*
 * Shows a borderless splash window while a background thread registers the application, checks for
 * an update and loads the file handlers. The Load event fills in the version, centres the form and
 * starts that thread. The thread reports progress and its outcome only through the Set* methods,
 * which repeat themselves on the UI thread through Invoke. Closing with OK means every step
 * finished, and Abort means one threw.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using SharedCode ;
using System.Diagnostics;
using System.Threading;

namespace Javelin
{
	/// <summary>
	/// Summary description for FormSplash.
	/// </summary>
	public class FormSplash : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Label lblVersion;
		private System.Windows.Forms.Label lblCopyright;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label lblProgress;
		private System.ComponentModel.Container components = null;
		private Thread initAppT;


		public FormSplash()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.panel1 = new System.Windows.Forms.Panel();
			this.panel2 = new System.Windows.Forms.Panel();
			this.lblVersion = new System.Windows.Forms.Label();
			this.lblCopyright = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.lblProgress = new System.Windows.Forms.Label();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.BackColor = System.Drawing.SystemColors.ActiveCaption;
			this.panel1.Controls.Add(this.panel2);
			this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel1.Location = new System.Drawing.Point(0, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(352, 232);
			this.panel1.TabIndex = 0;
			// 
			// panel2
			// 
			this.panel2.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.panel2.BackColor = System.Drawing.SystemColors.Window;
			this.panel2.Controls.Add(this.lblVersion);
			this.panel2.Controls.Add(this.lblCopyright);
			this.panel2.Controls.Add(this.label2);
			this.panel2.Controls.Add(this.lblProgress);
			this.panel2.Location = new System.Drawing.Point(1, 1);
			this.panel2.Name = "panel2";
			this.panel2.Size = new System.Drawing.Size(350, 230);
			this.panel2.TabIndex = 0;
			// 
			// lblVersion
			// 
			this.lblVersion.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.lblVersion.Location = new System.Drawing.Point(25, 107);
			this.lblVersion.Name = "lblVersion";
			this.lblVersion.Size = new System.Drawing.Size(299, 24);
			this.lblVersion.TabIndex = 7;
			this.lblVersion.Text = "Version x.x.xx";
			this.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// lblCopyright
			// 
			this.lblCopyright.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.lblCopyright.Location = new System.Drawing.Point(25, 83);
			this.lblCopyright.Name = "lblCopyright";
			this.lblCopyright.Size = new System.Drawing.Size(299, 24);
			this.lblCopyright.TabIndex = 6;
			this.lblCopyright.Text = "Copyright 2004. IxneLia, Inc.";
			this.lblCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// label2
			// 
			this.label2.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 21.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.label2.Location = new System.Drawing.Point(25, 19);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(299, 56);
			this.label2.TabIndex = 5;
			this.label2.Text = "Javelin";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// lblProgress
			// 
			this.lblProgress.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.lblProgress.Location = new System.Drawing.Point(25, 179);
			this.lblProgress.Name = "lblProgress";
			this.lblProgress.Size = new System.Drawing.Size(299, 24);
			this.lblProgress.TabIndex = 4;
			this.lblProgress.Text = "Splash Status Text Goes Here...";
			this.lblProgress.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// FormSplash
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.BackColor = System.Drawing.SystemColors.Window;
			this.ClientSize = new System.Drawing.Size(352, 232);
			this.Controls.Add(this.panel1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.Name = "FormSplash";
			this.Text = "FormSplash";
			this.Load += new System.EventHandler(this.FormSplash_Load);
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private void FormSplash_Load(object sender, System.EventArgs e)
		{
			this.lblVersion.Text = "Version " + Global.AppVersion;
			this.CenterToScreen();
			// The thread starts from Load, when the form's window handle already exists, which the
			// Invoke calls in the Set* methods need.
			BeginInitApp();
		}

		#region Misc Methods
		private delegate void SetInitFailedDel();
		private delegate void SetLabelTextDel(string text);
		private delegate void SetInitSuccessfullDel();
		private void SetLabelText(string text)
		{
			// Called from the worker thread, so the call is repeated through Invoke on the UI
			// thread; Invoke waits until the label is set before the worker goes on.
			if(this.InvokeRequired)
			{
				SetLabelTextDel del = new SetLabelTextDel(SetLabelText);
				this.Invoke(del, new Object[]{text});
			}
			else
			{
				this.lblProgress.Text = text;
			}
		}
		private void SetInitSuccessfull()
		{
			if(this.InvokeRequired)
			{
				SetInitSuccessfullDel del = new SetInitSuccessfullDel(SetInitSuccessfull);
				this.Invoke(del);
			}
			else
			{
				// Setting DialogResult and closing ends the modal ShowDialog in
				// JavelinClient.InitApp, which goes on to the main form only on OK.
				this.DialogResult = DialogResult.OK;
				this.Close();
			}
		}
		private void SetInitFailed()
		{
			if(this.InvokeRequired)
			{
				SetInitFailedDel del = new SetInitFailedDel(SetInitFailed);
				this.Invoke(del);
			}
			else
			{
				this.DialogResult = DialogResult.Abort;
				this.Close();
			}
		}
		private void RegisterApp()
		{
			SharedCode.UpdateAgentUtil.registerApplication(System.Windows.Forms.Application.ProductName, Global.AppVersion);
		}
		#endregion

		#region App Init
		private void BeginInitApp()
		{
			initAppT = new Thread(new ThreadStart(InitApp));
			initAppT.Name = "InitApp";
			// Background, so a still-running initialisation does not keep the process alive once
			// the forms are gone.
			initAppT.IsBackground = true;
			initAppT.Start();
		}
		private void InitApp()
		{
			try
			{
				SetLabelText("Registering Application...");
				RegisterApp();
				SetLabelText("Checking for Updates...");
				// A failed update check is logged inside IsUpdateAvailable and reads as no update,
				// so it never stops startup.
				if(Global.IsUpdateAvailable())
				{
					if(Global.ShowUpdateNotice() == DialogResult.Yes)
					{
						// Launch update agent to start update installation and terminate this application.
						String path = System.IO.Path.Combine(SharedCode.UpdateAgentUtil.getInstallationDirectory("UpdateAgent"), "UpdateAgent.exe");
						if(path != null && System.IO.File.Exists(path))
						{
							Console.WriteLine("UpdateAgent Path: " + path);
							System.Diagnostics.Process startProcess = new System.Diagnostics.Process();
							System.Diagnostics.ProcessStartInfo start = new System.Diagnostics.ProcessStartInfo(path, System.Windows.Forms.Application.ProductName);
							startProcess.StartInfo = start;
							startProcess.Start();
							// Exit is marshalled to the UI thread and the worker returns at once,
							// so on this path handlers are not loaded and no dialog result is set.
							this.Invoke(new MethodInvoker(System.Windows.Forms.Application.Exit));
							return;
						}
						// Inform User that UpdateAgent is not found.
						else
						{
							MessageBox.Show("Update Agent was not found in this computer. You must install Update Agent before" +
								" you can apply any updates.");
						}
					}
				}
				SetLabelText("Loading Handlers...");
				Handlers.LoadHandlers();
				SetInitSuccessfull();
			}
			catch(Exception ex)
			{
				// Any exception from registration or handler loading, such as a missing handler
				// config file, is shown in full and then reported as Abort.
				MessageBox.Show(ex.ToString());
				SetInitFailed();
			}
		}
		#endregion
	}
}
