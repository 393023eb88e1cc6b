/*
 * Client SOAP fault for a locked account. Both constructors use the fixed code UserAccountLocked
 * as the fault message and as the detail code.
 */
using System;
 
namespace Valvatec.Core.Exceptions
{
	/// <summary>
	/// Summary description for UserAccountLockedSoapException.
	/// </summary>
	public class UserAccountLockedSoapException : BaseSoapException
	{
		public UserAccountLockedSoapException() : base("UserAccountLocked")
		{
		}
 
		public UserAccountLockedSoapException(string msg, Exception innerException) : base("UserAccountLocked",  innerException)
		{
		}
	}
}
