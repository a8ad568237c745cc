/*
 * Pairs a file path with the FileHandler it belongs to and formats both for display; the handler
 * part is left out while no handler is set.
 */
namespace Javelin
{
	/// <summary>
	/// Summary description for InterfaceFile.
	/// </summary>
	public class InterfaceFile
	{
		private string _filePath;
		private FileHandler _handler;

		public InterfaceFile()
		{}
		#region Accessors
		public string FilePath
		{
			set
			{
				this._filePath = value;
			}
			get
			{
				return this._filePath;
			}
		}
		public FileHandler Handler
		{
			set
			{
				this._handler = value;
			}
			get
			{
				return this._handler;
			}
		}
		#endregion
		public override string ToString()
		{
			string temp = "";
			temp += "File Path: " + _filePath + "\n";
			if(_handler != null)
				temp += "Handler: " + _handler.Name + "(" + _handler.WorkingFolder + ")\n";
			return temp;
		}
		/// <summary>
		/// With false the parts are joined by "; ", as in "File Path: a.txt; Handler: Lab(work)";
		/// unlike ToString(), no trailing newline is added.
		/// </summary>
		public string ToString(bool separateIntoLines)
		{
			string temp = "";
			temp += "File Path: " + _filePath;
			if(separateIntoLines)
				temp += "\n";
			else
				temp += "; ";
			if(_handler != null)
				temp += "Handler: " + _handler.Name + "(" + _handler.WorkingFolder + ")";
			return temp;
		}
	}
}
