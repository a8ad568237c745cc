/*
 * Keeps the loaded file handlers. LoadHandlers reads a comma-separated name list from the program
 * INI file. For each name it builds a FileHandler from that handler's own INI file under the
 * config folder, then adds it to the synchronized HandlerCol keyed by name. theHandler is a
 * separate single instance outside that collection.
 */
using System;
using System.Collections;
using SharedCode;

namespace Javelin
{
	/// <summary>
	/// Summary description for Handlers.
	/// </summary>
	public class Handlers
	{
		public static FileHandler theHandler = new Javelin.FileHandler();
		public static Hashtable HandlerCol = Hashtable.Synchronized(new Hashtable());
		public Handlers()
		{
		}

		public static int LoadHandlers()
		{
			int count = 0;
			char[] delim = {','};
			string handlerList = global::Javelin.Global.iniFile.getIniParameter("Handlers", "HandlerList");
			if(handlerList == null)
				return 0;
			// Split keeps surrounding spaces and empty entries, so "A, B" yields the names "A" and
			// " B".
			string []handlers = handlerList.Split(delim);
			foreach(string handlerName in handlers)
			{
				Console.WriteLine("Loading Handler " + handlerName +  "...");
				// Hashtable.Add throws ArgumentException for a name already present, so a repeated
				// name or a second load stops the loop, with earlier handlers already added.
				Handlers.HandlerCol.Add(handlerName, 
					Handlers.ReadHandlerSettings(handlerName));
				count++;
			}
			Console.WriteLine(Handlers.ShowHandlers());
			return count;
		}
		public static FileHandler ReadHandlerSettings(string name)
		{
			FileHandler handler = new Javelin.FileHandler();
			handler.Name = name;
			return ReadHandlerSettings(handler);
		}
		public static FileHandler ReadHandlerSettings(FileHandler handler)
		{
			if(handler == null)
				handler = new FileHandler();
			IniFile INI = new SharedCode.IniFile(AppDomain.CurrentDomain.BaseDirectory 
				+ "config\\" + handler.Name + ".ini");
			if(!FileUtil.FileExists(INI.filePath))
				throw new global::Javelin.HandlerNotFoundException(
					"No cofig file was found for handler " + handler.Name, null);
			handler.ArchiveFolder 	=			INI.getIniParameter(handler.Name, "archiveFolder");
			handler.Password		=			INI.getIniParameter(handler.Name, "password");
			handler.Username		=			INI.getIniParameter(handler.Name, "username");
			handler.WorkingFolder	=			INI.getIniParameter(handler.Name, "workingFolder");
			try
			{
				// Convert.ToInt32 gives 0 for a null string and throws on non-numeric text, which
				// is rethrown as InvalidInterfaceID with the original as inner exception.
				handler.InterfaceID	= Convert.ToInt32(INI.getIniParameter(handler.Name, "interfaceid"));
			}
			catch(Exception ex)
			{
				throw new global::Javelin.InvalidInterfaceID(
					"Interface ID for Handler " + handler.Name + " is not a number.", ex);
			}

			return handler;
		}
		#region Misc Methods
		public static string ShowHandlers()
		{
			string data = "Global Handler Collection: \n";
			if(Handlers.HandlerCol == null)
				data +=  "No handlers loaded.";
			else
				foreach (FileHandler hand in Handlers.HandlerCol.Values)
				{
					data +=  "[" + hand.Name + "]\n";
					data +=  hand.ToString() + "\n";
				}
			return data;
		}

		#endregion
	}
}
