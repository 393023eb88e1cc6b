/*
 * Builds a locked-account SOAP exception and checks that its Detail holds an ExceptionDetails
 * element with a namespaced code attribute, and that its Message is that code.
 */
using System.Xml;
using Valvatec.Core.Exceptions;
using Xunit;

namespace CoreLibraries.Tests
{
    public class SoapExceptionTests
    {
        [Fact]
        public void LockedAccountFaultCarriesItsCodeInTheDetail()
        {
            var ex = new UserAccountLockedSoapException("ignored", null);

            var details = (XmlElement)ex.Detail.FirstChild;
            Assert.Equal("ExceptionDetails", details.LocalName);
            Assert.Equal("UserAccountLocked", details.GetAttribute("code", "www.faultdetails.example"));
            // Message is the code, not the "ignored" string passed to the constructor.
            Assert.Equal("UserAccountLocked", ex.Message);
        }
    }
}
