// Stand-in for the transcription cluster and server, which this machine lacks. On localhost only:
//   GET  /cluster/cluster.jsp?current.service=transcription-1.2   locator: header service.url
//   GET  /cluster/cluster.jsp?appComponent=updateAgent&file=NAME  update list from data/updates,
//                                                                with header "valid" when found
//   POST /transcription-1.2/hello                                 SOAP rpc/encoded endpoint:
//        authenticate (data/users.txt), canWeTalk, submitADT (data/interfaces.txt; each
//        submission kept in data/received as <sequence>_<interface id>.adt)
// Start: mono TransServer.exe PORT [DATAFOLDER]
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Xml;

namespace TransServer
{
	public class StubServer
	{
		const string Tns = "http://com.test/wsdl/TranscriptionEndpoint";
		readonly HttpListener listener = new HttpListener();
		readonly HashSet<string> sessions = new HashSet<string>();
		int submissions;

		public string DataFolder { get; private set; }
		public string ClusterURL { get; private set; }
		public string ReceivedFolder { get { return Path.Combine(DataFolder, "received"); } }

		public StubServer(int port, string dataFolder)
		{
			DataFolder = dataFolder;
			ClusterURL = "http://localhost:" + port + "/cluster/";
			listener.Prefixes.Add("http://localhost:" + port + "/");
		}

		/// <summary>Takes a free port on this machine.</summary>
		public static StubServer StartOnFreePort(string dataFolder)
		{
			var probe = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
			probe.Start();
			int port = ((IPEndPoint)probe.LocalEndpoint).Port;
			probe.Stop();
			var server = new StubServer(port, dataFolder);
			server.Start();
			return server;
		}

		public void Start()
		{
			Directory.CreateDirectory(ReceivedFolder);
			listener.Start();
			new Thread(() =>
			{
				while (listener.IsListening)
				{
					try { Answer(listener.GetContext()); }
					catch (Exception) { }
				}
			}) { IsBackground = true, Name = "TransServer" }.Start();
		}

		public void Stop()
		{
			listener.Close();
		}

		void Answer(HttpListenerContext context)
		{
			var request = context.Request;
			var response = context.Response;
			byte[] body = new byte[0];
			if (request.Url.AbsolutePath.EndsWith("/cluster.jsp"))
			{
				string file = request.QueryString["file"];
				string update = file == null ? null : Path.Combine(DataFolder, "updates", Path.GetFileName(file));
				if (request.QueryString["current.service"] == "transcription-1.2")
					response.AddHeader("service.url", "http://localhost:" + request.Url.Port + "/transcription-1.2/hello");
				else if (request.QueryString["appComponent"] == "updateAgent" && update != null && File.Exists(update))
				{
					response.AddHeader("valid", "true");
					body = File.ReadAllBytes(update);
				}
			}
			else if (request.HttpMethod == "POST")
			{
				var doc = new XmlDocument();
				doc.Load(request.InputStream);
				body = Encoding.UTF8.GetBytes(Soap(doc, request, response));
				response.ContentType = "text/xml; charset=utf-8";
			}
			else
				response.StatusCode = 404;
			response.ContentLength64 = body.Length;
			response.OutputStream.Write(body, 0, body.Length);
			response.Close();
		}

		string Soap(XmlDocument doc, HttpListenerRequest request, HttpListenerResponse response)
		{
			XmlElement call = doc.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")[0]
				.ChildNodes.OfType<XmlElement>().First();
			Func<string, string> arg = name => call[name] == null ? null : call[name].InnerText;
			Cookie cookie = request.Cookies["JSESSIONID"];
			bool signedIn;
			lock (sessions)
				signedIn = cookie != null && sessions.Contains(cookie.Value);
			string result = null;
			switch (call.LocalName)
			{
				case "authenticate":
					bool known = Lines("users.txt").Contains(arg("String_1") + " " + arg("String_2"));
					if (known)
					{
						string session = Guid.NewGuid().ToString("N");
						lock (sessions)
							sessions.Add(session);
						response.AppendHeader("Set-Cookie", "JSESSIONID=" + session + "; Path=/");
					}
					result = known ? "true" : "false";
					break;
				case "canWeTalk":
					result = "true";
					break;
				case "submitADT":
					if (!signedIn)
						return Fault(response, 301, "The session has timed out.");
					string id = arg("int_1");
					if (!Lines("interfaces.txt").Contains(id))
						return Fault(response, 203, "Interface " + id + " is not configured.");
					int n = Interlocked.Increment(ref submissions);
					File.WriteAllBytes(Path.Combine(ReceivedFolder, n.ToString("D4") + "_" + id + ".adt"),
						Convert.FromBase64String(arg("arrayOfbyte_2")));
					break;
				default:
					return Fault(response, 202, "Unknown call " + call.LocalName + ".");
			}
			string value = result == null ? "" : "<result xsi:type=\"xsd:boolean\">" + result + "</result>";
			return Envelope("<tns:" + call.LocalName + "Response>" + value + "</tns:" + call.LocalName + "Response>");
		}

		string[] Lines(string name)
		{
			return File.ReadAllLines(Path.Combine(DataFolder, name)).Select(l => l.Trim()).ToArray();
		}

		static string Fault(HttpListenerResponse response, int code, string description)
		{
			response.StatusCode = 500;
			return Envelope("<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" + description
				+ "</faultstring><detail><CodedException><code>" + code + "</code><description>" + description
				+ "</description></CodedException></detail></soap:Fault>");
		}

		static string Envelope(string content)
		{
			return "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\""
				+ " xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\""
				+ " xmlns:tns=\"" + Tns + "\"><soap:Body soap:encodingStyle=\"http://schemas.xmlsoap.org/soap/encoding/\">"
				+ content + "</soap:Body></soap:Envelope>";
		}

		static void Main(string[] args)
		{
			string folder = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data");
			var server = new StubServer(int.Parse(args[0]), folder);
			server.Start();
			Console.WriteLine("TransServer stand-in at " + server.ClusterURL + " with data in " + folder);
			Thread.Sleep(Timeout.Infinite);
		}
	}
}
