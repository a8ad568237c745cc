/*
 * Exception types for handler configuration and processing errors, each taking a message and an
 * inner exception. All derive from JavelinException, so one catch of that type covers them.
 * Handlers.ReadHandlerSettings throws HandlerNotFoundException and InvalidInterfaceID.
 */
using System;

namespace Javelin
{
	/// <summary>
	/// Summary description for JavelinExceptions.
	/// </summary>
	public class JavelinException : Exception
	{
		public JavelinException(string message, Exception innerException) : base(message, innerException)
		{
		}
	}

	public class HandlerNotFoundException : JavelinException
	{
		public HandlerNotFoundException(string message, Exception innerException) : base(message, innerException)
		{
		}
	}
	public class InvalidInterfaceID : JavelinException
	{
		public InvalidInterfaceID(string message, Exception innerException) : base(message, innerException)
		{
		}
	}
	public class InvalidUsernamePwd : JavelinException
	{
		public InvalidUsernamePwd(string message, Exception innerException) : base(message, innerException)
		{
		}
	}
	public class ArchiveException : JavelinException
	{
		public ArchiveException(string message, Exception innerException) : base(message, innerException)
		{
		}
	}
}
