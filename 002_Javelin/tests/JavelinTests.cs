/*
 * Tests run the program's own classes against the stub server. Each test gets a new temp folder
 * holding the stub's users.txt, interfaces.txt and updates folder, and a stub on a free port.
 * program.ini beside the tests is rewritten with that stub's cluster URLs, and HandlerCol is
 * emptied. Configured writes config\<name>.ini and reads it back through
 * Handlers.ReadHandlerSettings. RunOnce hands a handler a Recorder, lets it run until a given
 * number of events arrive, then stops it.
 */
using System;
using System.Collections;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using TransServer;
using Xunit;

namespace Javelin.Tests
{
	/// <summary>
	/// Runs the program's own classes as Main joins them: program.ini and config\<name>.ini beside
	/// the program (here the test folder), the stand-in server (stubs/TransServer) as cluster.
	/// </summary>
	public class JavelinTests : IDisposable
	{
		static readonly string Base = AppDomain.CurrentDomain.BaseDirectory;
		/// <summary>
		/// A new folder name per test instance keeps the files of one test out of another.
		/// </summary>
		readonly string temp = Path.Combine(Path.GetTempPath(), "javelin" + Guid.NewGuid().ToString("N"));
		readonly StubServer server;

		public JavelinTests()
		{
			Directory.CreateDirectory(Path.Combine(temp, "data", "updates"));
			// One account, "sample.user" with "password"; the stub looks for the line "user
			// password", so a handler configured with "wrong" is refused.
			File.WriteAllText(Path.Combine(temp, "data", "users.txt"), "sample.user password\n");
			// Only interface 81 is accepted by the stub; other ids get a fault on submit.
			File.WriteAllText(Path.Combine(temp, "data", "interfaces.txt"), "81\n");
			server = StubServer.StartOnFreePort(Path.Combine(temp, "data"));
			// Base is shared by every test while the temp folder and port change each time, so the
			// cluster entries are rewritten for each test.
			File.Delete(Base + "program.ini");
			// This query is the one the stub answers with a service.url header pointing at its
			// hello endpoint.
			Global.iniFile.writeIniParameter("Cluster", "TransClusterURL", server.ClusterURL + "cluster.jsp?current.service=transcription-1.2");
			Global.iniFile.writeIniParameter("Cluster", "JezebelClusterURL", server.ClusterURL);
			Directory.CreateDirectory(Base + "config");
			// HandlerCol is static, so without this, handlers added by one test would stay for the
			// next.
			Handlers.HandlerCol.Clear();
		}

		public void Dispose()
		{
			server.Stop();
		}

		FileHandler Configured(string name, string password, string interfaceid)
		{
			// For "adt" this gives workingFolder=<temp>/adtwork and
			// archiveFolder=<temp>/adtarchive; neither folder is created here, so tests that need
			// the working folder create it.
			File.WriteAllText(Base + "config/" + name + ".ini", "[" + name + "]\nworkingFolder=" + temp + "/" + name + "work\narchiveFolder="
				+ temp + "/" + name + "archive\nusername=sample.user\npassword=" + password + "\ninterfaceid=" + interfaceid + "\n");
			return Handlers.ReadHandlerSettings(name);
		}

		class Recorder : IFileHandlerEvents
		{
			/// <summary>
			/// Synchronized because the handler thread adds while the test thread reads Count.
			/// </summary>
			public ArrayList Events = ArrayList.Synchronized(new ArrayList());
			/// <summary>
			/// Manual reset, so the signal stays set and a WaitOne after HandlerStopped has fired
			/// still returns true.
			/// </summary>
			public ManualResetEvent Stopped = new ManualResetEvent(false);
			public void HandlerStarted(string name) { Events.Add("started " + name); }
			public void HandlerStopped(string name) { Events.Add("stopped " + name); Stopped.Set(); }
			public void FileRead(string filepath) { Events.Add("read " + Path.GetFileName(filepath)); }
			public void FileSent(string filepath) { Events.Add("sent " + Path.GetFileName(filepath)); }
			public void FileArchived(string filepath) { Events.Add("archived " + Path.GetFileName(filepath)); }
			public void UnableToSendFile(string filepath, string exMessage) { Events.Add("unable " + Path.GetFileName(filepath) + ": " + exMessage); }
			public void ErrorNotification(string message, string heading, Exception ex) { Events.Add("error " + message); }
		}

		/// <summary>Starts the handler, waits for one pass over its folder, stops it.</summary>
		static Recorder RunOnce(FileHandler handler, int events)
		{
			Recorder recorder = new Recorder();
			handler.Events = recorder;
			handler.Start();
			// Polls every 100 ms up to 300 times (about 30 s) until the count is reached, e.g. 7
			// for two files: "started" plus read, sent and archived for each.
			for(int wait = 0; wait < 300 && recorder.Events.Count < events; wait++)
				Thread.Sleep(100);
			handler.Stop();
			// Stop returns before the thread ends; waiting for HandlerStopped means the folders
			// are final when the test checks them.
			Assert.True(recorder.Stopped.WaitOne(30000));
			return recorder;
		}

		[Fact]
		public void LoadHandlersReadsEveryHandlerListed()
		{
			Global.iniFile.writeIniParameter("Handlers", "HandlerList", "alpha,beta");
			Configured("alpha", "password", "81");
			Configured("beta", "secret", "7");
			// "alpha,beta" in HandlerList gives 2 handlers, both found in HandlerCol by name.
			Assert.Equal(2, Handlers.LoadHandlers());
			FileHandler beta = (FileHandler)Handlers.HandlerCol["beta"];
			Assert.Equal(temp + "/betawork", beta.WorkingFolder);
			Assert.Equal(temp + "/betaarchive", beta.ArchiveFolder);
			Assert.Equal("secret", beta.Password);
			Assert.Equal(7, beta.InterfaceID);
		}

		[Fact]
		public void NonNumericInterfaceIdIsInvalidInterfaceID()
		{
			Configured("gamma", "password", "81");
			// The first call succeeds; the second overwrites the same file with a non-numeric id.
			Assert.Throws<InvalidInterfaceID>(() => Configured("gamma", "password", "eighty-one"));
		}

		[Fact]
		public void HandlerWithoutConfigFileIsHandlerNotFound()
		{
			Assert.Throws<HandlerNotFoundException>(() => Handlers.ReadHandlerSettings("unconfigured"));
		}

		[Fact]
		public void HandlerSendsAndArchivesRootAndSubfolderFiles()
		{
			FileHandler handler = Configured("adt", "password", "81");
			Directory.CreateDirectory(handler.WorkingFolder + "/ward3");
			File.WriteAllText(handler.WorkingFolder + "/ward3/one.hl7", "MSH|one");
			File.WriteAllText(handler.WorkingFolder + "/two.hl7", "MSH|two");
			Recorder recorder = RunOnce(handler, 7);
			// The expected list fixes the order in which the two files are handled: ward3/one.hl7
			// before two.hl7, and "stopped adt" last.
			Assert.Equal(new object[]{"started adt", "read one.hl7", "sent one.hl7", "archived one.hl7",
				"read two.hl7", "sent two.hl7", "archived two.hl7", "stopped adt"}, recorder.Events.ToArray());
			// The stub numbers submissions from 1 for each server instance, four digits then the
			// interface id: the first is 0001_81.adt.
			Assert.Equal("MSH|one", File.ReadAllText(Path.Combine(server.ReceivedFolder, "0001_81.adt")));
			Assert.Equal("MSH|two", File.ReadAllText(Path.Combine(server.ReceivedFolder, "0002_81.adt")));
			Assert.True(File.Exists(handler.ArchiveFolder + "/ward3/one.hl7"));
			Assert.True(File.Exists(handler.ArchiveFolder + "/two.hl7"));
			// Only files are counted, so the emptied ward3 folder may remain.
			Assert.Empty(Directory.GetFiles(handler.WorkingFolder, "*", SearchOption.AllDirectories));
		}

		[Fact]
		public void RefusedPasswordLeavesTheFileInPlace()
		{
			FileHandler handler = Configured("adt", "wrong", "81");
			Directory.CreateDirectory(handler.WorkingFolder);
			File.WriteAllText(handler.WorkingFolder + "/three.hl7", "MSH|three");
			// Three events: started, read, unable; the message is the one Send throws when
			// authentication fails.
			Recorder recorder = RunOnce(handler, 3);
			Assert.Equal("unable three.hl7: The server refused the username or password of handler adt.", recorder.Events[2]);
			Assert.True(File.Exists(handler.WorkingFolder + "/three.hl7"));
			// Send throws before submitADT is called, so the stub stored nothing.
			Assert.Empty(Directory.GetFiles(server.ReceivedFolder));
		}

		[Fact]
		public void MainWindowListsHandlersAndWhatTheyReport()
		{
			FileHandler handler = Configured("adt", "password", "81");
			// FormMain's constructor reads HandlerCol, so the handler must be added before the
			// form is built.
			Handlers.HandlerCol.Add("adt", handler);
			using(FormMain form = new FormMain())
			{
				Assert.Same(form, handler.Events);
				Assert.Same(form, Handlers.theHandler.Events);
				ListView handlers = (ListView)form.Controls.Find("lvHandlers", true)[0];
				Assert.Equal("adt", handlers.Items[0].Text);
				Assert.Equal("Stopped", handlers.Items[0].SubItems[2].Text);
				// The test thread created the form, so AddEvent adds the line directly, without
				// Invoke.
				handler.Events.FileSent("/work/x.hl7");
				handler.Events.UnableToSendFile("/work/y.hl7", "refused");
				ListBox events = (ListBox)form.Controls.Find("lbEvents", true)[0];
				Assert.EndsWith("Sent /work/x.hl7", (string)events.Items[0]);
				Assert.EndsWith("Unable to send /work/y.hl7: refused", (string)events.Items[1]);
			}
		}

		[Fact]
		public void UpdateIsAvailableOnlyWhenTheClusterListsANewerVersion()
		{
			// The stub serves the file named after Application.ProductName as the update list.
			File.WriteAllText(Path.Combine(server.DataFolder, "updates", Application.ProductName + ".txt"), "0.9.0\n1.0.1\n");
			Assert.True(Global.IsUpdateAvailable());
			File.WriteAllText(Path.Combine(server.DataFolder, "updates", Application.ProductName + ".txt"), "1.0.0\n");
			Assert.False(Global.IsUpdateAvailable());
			server.Stop();
			// With the server gone, the check gives false instead of throwing.
			Assert.False(Global.IsUpdateAvailable());
		}

		[Fact]
		public void LogEssentialWritesBesideTheProgram()
		{
			string text = "essential " + Guid.NewGuid();
			Global.LogEssential(text);
			Global.LogVerbose("verbose " + text);
			// The log is logs/logfile.txt beside the program, and the verbose line must not appear
			// in it.
			string log = File.ReadAllText(Base + "logs/logfile.txt");
			Assert.Contains(text, log);
			Assert.DoesNotContain("verbose " + text, log);
		}
	}
}
