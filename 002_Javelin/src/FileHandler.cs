using System;
using System.Collections;
using System.IO;
using System.Threading;
using SharedCode;
using WebSrvc;

namespace Javelin
{
	/// <summary>
	/// Watches one working folder on a thread of its own. Each file found there is read, sent to
	/// the transcription server and moved to the archive folder, and every step is reported to the
	/// application class through Events.
	/// </summary>
	public class FileHandler
	{
		private string _name;
		private string _workingFolder;
		private string _archiveFolder;
		private string _username;
		private string _password;
		private int _interfaceID;
		private IFileHandlerEvents _events;
		private Thread _watchT;
		private volatile bool _running = false;
		private AutoResetEvent _wake = new AutoResetEvent(false);
		/// <summary>
		/// Files handed out by GetFilesInFolder stay here until archived, so a file that could not
		/// be sent is not sent again on every pass. A locked file is taken out again, so a later
		/// pass takes it once it is written.
		/// </summary>
		private Hashtable _ignoreFilePaths = new Hashtable();
		/// <summary>
		/// Milliseconds between two looks at the working folder.
		/// </summary>
		private int _pollInterval = 1000;

		public FileHandler()
		{
		}

		#region Accessors
		public string Name
		{
			set { this._name = value; }
			get { return this._name; }
		}
		public string WorkingFolder
		{
			set { this._workingFolder = value; }
			get { return this._workingFolder; }
		}
		public string ArchiveFolder
		{
			set { this._archiveFolder = value; }
			get { return this._archiveFolder; }
		}
		public string Username
		{
			set { this._username = value; }
			get { return this._username; }
		}
		public string Password
		{
			set { this._password = value; }
			get { return this._password; }
		}
		public int InterfaceID
		{
			set { this._interfaceID = value; }
			get { return this._interfaceID; }
		}
		/// <summary>
		/// The application class that hears what this handler does.
		/// </summary>
		public IFileHandlerEvents Events
		{
			set { this._events = value; }
			get { return this._events; }
		}
		public bool IsRunning
		{
			get { return this._running; }
		}
		#endregion

		#region Start / Stop
		/// <summary>
		/// Starting a running handler does nothing. The thread carries the handler's name, which the
		/// log writes beside each entry.
		/// </summary>
		public void Start()
		{
			if(_running)
				return;
			_running = true;
			_watchT = new Thread(new ThreadStart(Watch));
			_watchT.Name = _name;
			_watchT.IsBackground = true;
			_watchT.Start();
		}
		/// <summary>
		/// Returns at once. The thread finishes the file in hand, then reports HandlerStopped.
		/// </summary>
		public void Stop()
		{
			_running = false;
			_wake.Set();
		}
		#endregion

		#region Watching
		private void Watch()
		{
			Global.LogEssential("Handler " + _name + " started on " + _workingFolder);
			_events.HandlerStarted(_name);
			while(_running)
			{
				try
				{
					foreach(string filepath in FileUtil.GetFilesInFolder(_workingFolder, _ignoreFilePaths, true))
					{
						if(!_running)
							break;
						InterfaceFile file = new InterfaceFile();
						file.FilePath = filepath;
						file.Handler = this;
						ProcessFile(file);
					}
				}
				catch(Exception ex)
				{
					Global.LogEssential("Handler " + _name + " failed while watching its folder. " + ex.ToString());
				}
				_wake.WaitOne(_pollInterval, false);
			}
			Global.LogEssential("Handler " + _name + " stopped.");
			_events.HandlerStopped(_name);
		}

		/// <summary>
		/// A failed send leaves the file where it was; a failed archive reports the error and
		/// leaves it too.
		/// </summary>
		private void ProcessFile(InterfaceFile file)
		{
			string filepath = file.FilePath;
			// A file taken away since the folder was listed is skipped like a locked one.
			if(!FileUtil.FileExists(filepath) || FileUtil.IsLocked(filepath))
			{
				_ignoreFilePaths.Remove(filepath);
				return;
			}
			byte[] bytes = FileUtil.ReadFile(filepath);
			Global.LogVerbose("File read. " + file.ToString(false));
			_events.FileRead(filepath);
			try
			{
				Send(bytes);
			}
			catch(Exception ex)
			{
				Global.LogEssential("Unable to send file " + filepath + ". " + ex.ToString());
				_events.UnableToSendFile(filepath, ex.Message);
				return;
			}
			Global.LogVerbose("File sent. " + file.ToString(false));
			_events.FileSent(filepath);
			try
			{
				Archive(filepath);
			}
			catch(ArchiveException ex)
			{
				_events.ErrorNotification(ex.Message, "Handler " + _name, ex);
				return;
			}
			_ignoreFilePaths.Remove(filepath);
			Global.LogVerbose("File archived. " + file.ToString(false));
			_events.FileArchived(filepath);
		}

		private void Send(byte[] bytes)
		{
			TransWrapper wrapper = new TransWrapper();
			wrapper.IniFile = Global.iniFile;
			wrapper.InitConnection();
			if(!wrapper.authenticateSync(_username, _password, ""))
				throw new InvalidUsernamePwd("The server refused the username or password of handler " + _name + ".", null);
			wrapper.submitADTSync(_interfaceID, bytes);
		}

		/// <summary>
		/// The file keeps its path below the working folder, so "work\a\x.txt" goes to
		/// "archive\a\x.txt".
		/// </summary>
		private void Archive(string filepath)
		{
			string target = Path.Combine(_archiveFolder,
				FileUtil.PathDiff(filepath, _workingFolder).TrimStart('\\', '/'));
			try
			{
				Directory.CreateDirectory(Path.GetDirectoryName(target));
				File.Move(filepath, target);
			}
			catch(Exception ex)
			{
				throw new ArchiveException("Unable to move " + filepath + " to the archive folder " + _archiveFolder + ". " + ex.Message, ex);
			}
		}
		#endregion

		/// <summary>
		/// One line a setting, each ending with a newline. The password is not shown.
		/// </summary>
		public override string ToString()
		{
			string temp = "";
			temp += "Working Folder: " + _workingFolder + "\n";
			temp += "Archive Folder: " + _archiveFolder + "\n";
			temp += "Username: " + _username + "\n";
			temp += "Interface ID: " + _interfaceID + "\n";
			temp += "State: " + (_running ? "Running" : "Stopped") + "\n";
			return temp;
		}
	}
}
