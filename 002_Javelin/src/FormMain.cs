/*
 * Main window and receiver of every handler's reports. The constructor makes this form the Events
 * target of Handlers.theHandler and of each handler in HandlerCol, and adds one list row per
 * handler with the handler itself kept in the row's Tag. Start and Stop act on the rows chosen by
 * ChosenHandlers. Handler threads call the IFileHandlerEvents methods, which all go through
 * AddEvent: it moves onto the UI thread, adds a timed line and refreshes the State column. Closing
 * the window stops every handler.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Javelin
{
	/// <summary>
	/// The main window and the application class: it hands itself to every handler, shows the
	/// loaded handlers with their state, starts and stops them, and lists what they report.
	/// </summary>
	public class FormMain : System.Windows.Forms.Form, IFileHandlerEvents
	{
		private System.Windows.Forms.ListView lvHandlers;
		private System.Windows.Forms.ColumnHeader colName;
		private System.Windows.Forms.ColumnHeader colWorkDir;
		private System.Windows.Forms.ColumnHeader colState;
		private System.Windows.Forms.Button bttnStart;
		private System.Windows.Forms.Button bttnStop;
		private System.Windows.Forms.Button bttnTest;
		private System.Windows.Forms.ListBox lbEvents;
		private System.ComponentModel.Container components = null;

		public FormMain()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// theHandler gets this form as its Events here and is stopped in FormMain_Closing,
			// separately from the handlers walked in HandlerCol.
			Handlers.theHandler.Events = this;
			foreach(FileHandler handler in Handlers.HandlerCol.Values)
			{
				handler.Events = this;
				// The third cell stays blank until ShowStates fills it; ShowStates writes
				// SubItems[2], so this order must match colName, colWorkDir, colState.
				ListViewItem item = new ListViewItem(new string[]{handler.Name, handler.WorkingFolder, ""});
				// The Tag lets ChosenHandlers and ShowStates get from a row to its FileHandler
				// without a lookup by name.
				item.Tag = handler;
				this.lvHandlers.Items.Add(item);
			}
			ShowStates();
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
			this.lvHandlers = new System.Windows.Forms.ListView();
			this.colName = new System.Windows.Forms.ColumnHeader();
			this.colWorkDir = new System.Windows.Forms.ColumnHeader();
			this.colState = new System.Windows.Forms.ColumnHeader();
			this.bttnStart = new System.Windows.Forms.Button();
			this.bttnStop = new System.Windows.Forms.Button();
			this.bttnTest = new System.Windows.Forms.Button();
			this.lbEvents = new System.Windows.Forms.ListBox();
			this.SuspendLayout();
			// 
			// lvHandlers
			// 
			this.lvHandlers.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.lvHandlers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {this.colName, this.colWorkDir, this.colState});
			this.lvHandlers.FullRowSelect = true;
			this.lvHandlers.HideSelection = false;
			this.lvHandlers.Location = new System.Drawing.Point(9, 9);
			this.lvHandlers.Name = "lvHandlers";
			this.lvHandlers.Size = new System.Drawing.Size(492, 120);
			this.lvHandlers.TabIndex = 0;
			this.lvHandlers.View = System.Windows.Forms.View.Details;
			// 
			// colName
			// 
			this.colName.Text = "Handler";
			this.colName.Width = 120;
			// 
			// colWorkDir
			// 
			this.colWorkDir.Text = "Working Folder";
			this.colWorkDir.Width = 280;
			// 
			// colState
			// 
			this.colState.Text = "State";
			this.colState.Width = 80;
			// 
			// bttnStart
			// 
			this.bttnStart.Location = new System.Drawing.Point(9, 138);
			this.bttnStart.Name = "bttnStart";
			this.bttnStart.TabIndex = 1;
			this.bttnStart.Text = "Start";
			this.bttnStart.Click += new System.EventHandler(this.bttnStart_Click);
			// 
			// bttnStop
			// 
			this.bttnStop.Location = new System.Drawing.Point(90, 138);
			this.bttnStop.Name = "bttnStop";
			this.bttnStop.TabIndex = 2;
			this.bttnStop.Text = "Stop";
			this.bttnStop.Click += new System.EventHandler(this.bttnStop_Click);
			// 
			// bttnTest
			// 
			this.bttnTest.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
			this.bttnTest.Location = new System.Drawing.Point(426, 138);
			this.bttnTest.Name = "bttnTest";
			this.bttnTest.TabIndex = 3;
			this.bttnTest.Text = "Test...";
			this.bttnTest.Click += new System.EventHandler(this.bttnTest_Click);
			// 
			// lbEvents
			// 
			this.lbEvents.Anchor = (System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right);
			this.lbEvents.HorizontalScrollbar = true;
			this.lbEvents.Location = new System.Drawing.Point(9, 171);
			this.lbEvents.Name = "lbEvents";
			this.lbEvents.Size = new System.Drawing.Size(492, 212);
			this.lbEvents.TabIndex = 4;
			// 
			// FormMain
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(510, 392);
			this.Controls.Add(this.lbEvents);
			this.Controls.Add(this.bttnTest);
			this.Controls.Add(this.bttnStop);
			this.Controls.Add(this.bttnStart);
			this.Controls.Add(this.lvHandlers);
			this.Name = "FormMain";
			this.Text = "Javelin";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.FormMain_Closing);
			this.ResumeLayout(false);

		}
		#endregion

		#region Handler Control
		/// <summary>
		/// Start and Stop act on the selected handlers, or on all of them when none is selected.
		/// </summary>
		private System.Collections.ICollection ChosenHandlers()
		{
			// With no row selected, the values of HandlerCol itself are returned rather than a
			// copy of the rows.
			if(this.lvHandlers.SelectedItems.Count == 0)
				return Handlers.HandlerCol.Values;
			System.Collections.ArrayList chosen = new System.Collections.ArrayList();
			foreach(ListViewItem item in this.lvHandlers.SelectedItems)
				chosen.Add(item.Tag);
			return chosen;
		}

		private void bttnStart_Click(object sender, System.EventArgs e)
		{
			// Start on a handler that is already running returns at once, so a selection mixing
			// running and stopped handlers only starts the stopped ones.
			foreach(FileHandler handler in ChosenHandlers())
				handler.Start();
		}

		private void bttnStop_Click(object sender, System.EventArgs e)
		{
			// Stop clears IsRunning at once, but the State column changes only at the next
			// AddEvent, normally the HandlerStopped report from that handler's thread.
			foreach(FileHandler handler in ChosenHandlers())
				handler.Stop();
		}

		private void bttnTest_Click(object sender, System.EventArgs e)
		{
			new FormTest().Show();
		}

		private void FormMain_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Each Stop only signals and returns, and handler threads are background threads, so
			// closing does not wait for a file in hand.
			foreach(FileHandler handler in Handlers.HandlerCol.Values)
				handler.Stop();
			Handlers.theHandler.Stop();
		}

		private void ShowStates()
		{
			// The column shows IsRunning as it is now, not as of the event that triggered the
			// refresh.
			foreach(ListViewItem item in this.lvHandlers.Items)
				item.SubItems[2].Text = ((FileHandler)item.Tag).IsRunning ? "Running" : "Stopped";
		}
		#endregion

		#region IFileHandlerEvents
		private delegate void AddEventDel(string text);
		/// <summary>
		/// Handler threads call in here. Invoke re-enters on the UI thread, as FormSplash does.
		/// </summary>
		private void AddEvent(string text)
		{
			// From a handler thread, Invoke re-enters this method on the UI thread and blocks that
			// handler until the line is added, so lines appear in the order the handlers report.
			if(this.InvokeRequired)
			{
				AddEventDel del = new AddEventDel(AddEvent);
				this.Invoke(del, new Object[]{text});
			}
			else
			{
				// Time of day only, two spaces, then the text, e.g. "14:05:09  Sent /work/x.hl7";
				// the main-window test checks only the end of the line.
				this.lbEvents.Items.Add(DateTime.Now.ToString("HH:mm:ss") + "  " + text);
				ShowStates();
			}
		}

		public void HandlerStarted(string name)
		{
			AddEvent("Handler " + name + " started.");
		}
		public void HandlerStopped(string name)
		{
			AddEvent("Handler " + name + " stopped.");
		}
		public void FileRead(string filepath)
		{
			AddEvent("Read " + filepath);
		}
		public void FileSent(string filepath)
		{
			AddEvent("Sent " + filepath);
		}
		public void FileArchived(string filepath)
		{
			AddEvent("Archived " + filepath);
		}
		public void UnableToSendFile(string filepath, string exMessage)
		{
			AddEvent("Unable to send " + filepath + ": " + exMessage);
		}
		public void ErrorNotification(string message, string heading, Exception ex)
		{
			AddEvent(heading + ": " + message);
			// The line is added first, then Global.DisplayError runs on the UI thread; through
			// Invoke the handler thread waits until it returns.
			Global.DisplayErrorDel del = new Global.DisplayErrorDel(Global.DisplayError);
			if(this.InvokeRequired)
				this.Invoke(del, new Object[]{message, heading, ex});
			else
				del(message, heading, ex);
		}
		#endregion
	}
}
