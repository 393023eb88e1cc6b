/*
 * Client SOAP fault whose message and detail code are both UserNotAuthenticated. It can optionally
 * wrap an inner exception as the underlying cause.
 */
using System;
 
namespace Valvatec.Core.Exceptions
{
	/// <summary>
	/// Summary description for UserNotAuthenticatedSoapException.
	/// </summary>
	public class UserNotAuthenticatedSoapException : BaseSoapException
	{
		public UserNotAuthenticatedSoapException() : base("UserNotAuthenticated")
		{
		}
 
		public UserNotAuthenticatedSoapException(string msg, Exception innerException) : base("UserNotAuthenticated", innerException)
		{
		}
	}
}
