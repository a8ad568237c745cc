/*
 * Test window that drives the shared handler and transfer wrapper by hand. Buttons copy the folder
 * text boxes into Handlers.theHandler, show its properties, start and stop it, reload handlers
 * from the INI file, and run a connection, authentication and submit sequence against
 * Global.GlobalTransWrapper. Every action works on static objects, so it sees and changes the same
 * state as the rest of the program.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Javelin
{
	/// <summary>
	/// Summary description for FormTest.
	/// </summary>
	public class FormTest : System.Windows.Forms.Form
	{
		private System.Windows.Forms.GroupBox groupHandler;
		private System.Windows.Forms.TextBox txtWorkDir;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox txtArchiveDir;
		private System.Windows.Forms.Button bttnStart;
		private System.Windows.Forms.Button bttnStop;
		private System.Windows.Forms.RichTextBox rtbFiles;
		private System.Windows.Forms.Button bttnShowProps;
		private System.Windows.Forms.Button bttnSetProps;
		private System.Windows.Forms.Button bttnMisc;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Button getTransServer;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public FormTest()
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
			this.groupHandler = new System.Windows.Forms.GroupBox();
			this.bttnSetProps = new System.Windows.Forms.Button();
			this.bttnShowProps = new System.Windows.Forms.Button();
			this.rtbFiles = new System.Windows.Forms.RichTextBox();
			this.bttnStop = new System.Windows.Forms.Button();
			this.bttnStart = new System.Windows.Forms.Button();
			this.label2 = new System.Windows.Forms.Label();
			this.txtArchiveDir = new System.Windows.Forms.TextBox();
			this.label1 = new System.Windows.Forms.Label();
			this.txtWorkDir = new System.Windows.Forms.TextBox();
			this.bttnMisc = new System.Windows.Forms.Button();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.getTransServer = new System.Windows.Forms.Button();
			this.groupHandler.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// groupHandler
			// 
			this.groupHandler.Controls.Add(this.bttnSetProps);
			this.groupHandler.Controls.Add(this.bttnShowProps);
			this.groupHandler.Controls.Add(this.rtbFiles);
			this.groupHandler.Controls.Add(this.bttnStop);
			this.groupHandler.Controls.Add(this.bttnStart);
			this.groupHandler.Controls.Add(this.label2);
			this.groupHandler.Controls.Add(this.txtArchiveDir);
			this.groupHandler.Controls.Add(this.label1);
			this.groupHandler.Controls.Add(this.txtWorkDir);
			this.groupHandler.Location = new System.Drawing.Point(6, 9);
			this.groupHandler.Name = "groupHandler";
			this.groupHandler.Size = new System.Drawing.Size(348, 249);
			this.groupHandler.TabIndex = 0;
			this.groupHandler.TabStop = false;
			this.groupHandler.Text = "Handler";
			// 
			// bttnSetProps
			// 
			this.bttnSetProps.Location = new System.Drawing.Point(288, 39);
			this.bttnSetProps.Name = "bttnSetProps";
			this.bttnSetProps.Size = new System.Drawing.Size(51, 23);
			this.bttnSetProps.TabIndex = 8;
			this.bttnSetProps.Text = "Set";
			this.bttnSetProps.Click += new System.EventHandler(this.bttnSetProps_Click);
			// 
			// bttnShowProps
			// 
			this.bttnShowProps.Location = new System.Drawing.Point(9, 219);
			this.bttnShowProps.Name = "bttnShowProps";
			this.bttnShowProps.Size = new System.Drawing.Size(111, 23);
			this.bttnShowProps.TabIndex = 7;
			this.bttnShowProps.Text = "Show Properties";
			this.bttnShowProps.Click += new System.EventHandler(this.bttnShowProps_Click);
			// 
			// rtbFiles
			// 
			this.rtbFiles.Location = new System.Drawing.Point(114, 132);
			this.rtbFiles.Name = "rtbFiles";
			this.rtbFiles.Size = new System.Drawing.Size(222, 63);
			this.rtbFiles.TabIndex = 6;
			this.rtbFiles.Text = "files....";
			// 
			// bttnStop
			// 
			this.bttnStop.Location = new System.Drawing.Point(12, 168);
			this.bttnStop.Name = "bttnStop";
			this.bttnStop.TabIndex = 5;
			this.bttnStop.Text = "Stop";
			this.bttnStop.Click += new System.EventHandler(this.bttnStop_Click);
			// 
			// bttnStart
			// 
			this.bttnStart.Location = new System.Drawing.Point(6, 132);
			this.bttnStart.Name = "bttnStart";
			this.bttnStart.TabIndex = 4;
			this.bttnStart.Text = "Start";
			this.bttnStart.Click += new System.EventHandler(this.bttnStart_Click);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(9, 63);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(81, 23);
			this.label2.TabIndex = 3;
			this.label2.Text = "Archive Folder:";
			// 
			// txtArchiveDir
			// 
			this.txtArchiveDir.Location = new System.Drawing.Point(93, 60);
			this.txtArchiveDir.Name = "txtArchiveDir";
			this.txtArchiveDir.Size = new System.Drawing.Size(186, 20);
			this.txtArchiveDir.TabIndex = 2;
			this.txtArchiveDir.Text = "c:\\data\\javelin\\workDir";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(6, 27);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(81, 23);
			this.label1.TabIndex = 1;
			this.label1.Text = "Work Folder:";
			// 
			// txtWorkDir
			// 
			this.txtWorkDir.Location = new System.Drawing.Point(90, 27);
			this.txtWorkDir.Name = "txtWorkDir";
			this.txtWorkDir.Size = new System.Drawing.Size(189, 20);
			this.txtWorkDir.TabIndex = 0;
			this.txtWorkDir.Text = "c:\\data\\javelin\\workDir";
			// 
			// bttnMisc
			// 
			this.bttnMisc.Location = new System.Drawing.Point(9, 345);
			this.bttnMisc.Name = "bttnMisc";
			this.bttnMisc.TabIndex = 5;
			this.bttnMisc.Text = "Misc";
			this.bttnMisc.Click += new System.EventHandler(this.bttnMisc_Click);
			// 
			// groupBox1
			// 
			this.groupBox1.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.groupBox1.Controls.Add(this.getTransServer);
			this.groupBox1.Location = new System.Drawing.Point(366, 9);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(492, 249);
			this.groupBox1.TabIndex = 6;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Trans Wrapper";
			// 
			// getTransServer
			// 
			this.getTransServer.Location = new System.Drawing.Point(15, 27);
			this.getTransServer.Name = "getTransServer";
			this.getTransServer.Size = new System.Drawing.Size(99, 23);
			this.getTransServer.TabIndex = 0;
			this.getTransServer.Text = "Get Trans Server";
			this.getTransServer.Click += new System.EventHandler(this.getTransServer_Click);
			// 
			// FormTest
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(871, 470);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.bttnMisc);
			this.Controls.Add(this.groupHandler);
			this.Name = "FormTest";
			this.Text = "FormTest";
			this.groupHandler.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private void bttnShowProps_Click(object sender, System.EventArgs e)
		{
			MessageBox.Show(Handlers.theHandler.ToString());
		}

		private void bttnSetProps_Click(object sender, System.EventArgs e)
		{
			// Only the single theHandler object changes; handlers held in Handlers.HandlerCol keep
			// the values read from their own INI files.
			Handlers.theHandler.ArchiveFolder = this.txtArchiveDir.Text;
			Handlers.theHandler.WorkingFolder = this.txtWorkDir.Text;
		}

		private void bttnMisc_Click(object sender, System.EventArgs e)
		{
			// Runs the same load the splash screen ran at startup; see LoadHandlers for what
			// happens to names already in HandlerCol.
			Handlers.LoadHandlers();
		}

		private void bttnStart_Click(object sender, System.EventArgs e)
		{
			Handlers.theHandler.Start();
		}

		private void bttnStop_Click(object sender, System.EventArgs e)
		{
			Handlers.theHandler.Stop();
		}

		private void getTransServer_Click(object sender, System.EventArgs e)
		{
			try
			{
				// The wrapper is given the program INI file first and only then opens its
				// connection; the calls after that go through the connection it opened.
				global::Javelin.Global.GlobalTransWrapper.IniFile =
					global::Javelin.Global.iniFile;
				global::Javelin.Global.GlobalTransWrapper.InitConnection();
				MessageBox.Show(global::Javelin.Global.GlobalTransWrapper.authenticateSync(
					"sample.user", "password", "").ToString());
				MessageBox.Show(global::Javelin.Global.GlobalTransWrapper.canWeTalk().ToString());
				byte[] adtcontents = SharedCode.FileUtil.ReadFile("C:\\data\\development\\adt\\testadt.txt");
				MessageBox.Show(adtcontents.Length.ToString());
				global::Javelin.Global.GlobalTransWrapper.submitADTSync(81, adtcontents);
			}
			catch(Exception ex)
			{
				// The first failing step ends the sequence, its full exception text is shown, and
				// the later steps do not run.
				MessageBox.Show(ex.ToString());
			}
		}
	}
}
