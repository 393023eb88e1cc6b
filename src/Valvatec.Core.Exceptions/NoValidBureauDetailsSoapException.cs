/*
 * Client SOAP fault that uses the fixed string NoValidBureauDetails as both its message and its
 * detail code.
 */
using System;
 
namespace Valvatec.Core.Exceptions
{
	public class NoValidBureauDetailsSoapException : BaseSoapException
	{
		public NoValidBureauDetailsSoapException() : base("NoValidBureauDetails")
		{
		}
 
		public NoValidBureauDetailsSoapException( Exception innerException) : base("NoValidBureauDetails", innerException)
		{
		}
	}
}
