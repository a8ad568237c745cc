using System;

namespace Javelin
{
	/// <summary>
	/// Interface that Application class uses to interact with Handlers.
	/// </summary>
	public interface IFileHandlerEvents
	{
		void HandlerStarted(string name);
		void HandlerStopped(string name);
		void FileRead(string filepath);
		void FileSent(string filepath);
		void FileArchived(string filepath);
		/// <summary>
		/// Only the exception's message text is passed, not the exception itself.
		/// </summary>
		void UnableToSendFile(string filepath, string exMessage);
		/// <summary>
		/// Has the same parameters as Global.DisplayErrorDel.
		/// </summary>
		void ErrorNotification(string message, string heading, Exception ex);
	}
}
