/*
 * SOAP fault with the code UploadMessageQueueError. The parameterless form is a client fault,
 * while the form taking a message and an inner exception reports a server fault.
 */
using System;
using System.Web.Services.Protocols;
 
namespace Valvatec.Core.Exceptions
{
	/// <summary>
	/// Summary description for UploadMessageQueueSoapException.
	/// </summary>
	public class UploadMessageQueueSoapException : BaseSoapException
	{
 
		public UploadMessageQueueSoapException() : base("UploadMessageQueueError")
		{
		}
 
		public UploadMessageQueueSoapException(string p_msg, Exception innerException) : base("UploadMessageQueueError", p_msg, innerException, SoapException.ServerFaultCode)
		{
		}
	}
}
