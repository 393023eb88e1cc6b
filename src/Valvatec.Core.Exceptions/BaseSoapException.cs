/*
 * Builds SOAP faults whose message is an exception code, and whose fault detail repeats that code
 * as an attribute so that a client can read it in a structured way. The first three constructors
 * mark the fault as a client fault. The fourth takes the fault code from the caller. Every
 * constructor passes its result from the static BuildXmlNode helper to the SoapException base, so
 * the class keeps no instance state.
 */
using System;
using System.Xml;
using System.Web.Services.Protocols;
 
 
namespace Valvatec.Core.Exceptions
{
 
	public class BaseSoapException : SoapException
	{
 
		public BaseSoapException(string p_exceptionCode) : base( p_exceptionCode, SoapException.ClientFaultCode, "", BuildXmlNode(p_exceptionCode))
		{
		}
 
		public BaseSoapException(string p_exceptionCode, Exception innerException) : base( p_exceptionCode, SoapException.ClientFaultCode, "", BuildXmlNode(p_exceptionCode), innerException)
		{
		}
 
		public BaseSoapException(string p_exceptionCode, string p_msg, Exception innerException) : 
			base( p_exceptionCode, 
				SoapException.ClientFaultCode, 
				p_msg,
				BuildXmlNode(p_exceptionCode), 
				innerException)
		{
		}

		public BaseSoapException(string p_exceptionCode, string p_msg, Exception innerException, XmlQualifiedName code) : 
			base( p_exceptionCode, 
				code, 
				p_msg,
				BuildXmlNode(p_exceptionCode), 
				innerException)
		{
		}
 

		/// <summary>
		/// Wraps an ExceptionDetails element in a standard SOAP detail element and puts the code on
		/// it as a namespaced attribute. For example, "UserNotAuthorised" yields
		/// detail/ExceptionDetails with code="UserNotAuthorised".
		/// </summary>
		private static XmlNode BuildXmlNode(string p_exceptionCode)
		{
			XmlDocument  doc = new XmlDocument();
	
			XmlNode nodeDetail = doc.CreateNode( XmlNodeType.Element, System.Web.Services.Protocols.SoapException.DetailElementName.Name , System.Web.Services.Protocols.SoapException.DetailElementName.Namespace);
			XmlNode exceptionDetails = doc.CreateNode( XmlNodeType.Element, "ExceptionDetails" , "www.faultdetails.example");
			XmlAttribute exceptionCode = doc.CreateAttribute( "code","www.faultdetails.example");

			exceptionCode.Value =p_exceptionCode;
			exceptionDetails.Attributes.Append( exceptionCode);
			nodeDetail.AppendChild(exceptionDetails);
			return nodeDetail;
		}
	}
}
