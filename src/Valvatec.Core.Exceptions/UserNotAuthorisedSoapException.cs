/*
 * Client SOAP fault that uses UserNotAuthorised as its message and detail code, with or without an
 * inner exception.
 */
using System;
 
namespace Valvatec.Core.Exceptions
{
	public class UserNotAuthorisedSoapException : BaseSoapException
	{
		public UserNotAuthorisedSoapException() : base("UserNotAuthorised")
		{
		}
 
		public UserNotAuthorisedSoapException(Exception innerException) : base("UserNotAuthorised", innerException)
		{
		}
 
	}
}
