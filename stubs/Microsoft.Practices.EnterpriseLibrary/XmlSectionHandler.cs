// Stand-in for Enterprise Library Common: hands the loggingConfiguration and exceptionHandling sections over as XML.
using System.Configuration;
using System.Xml;

namespace Microsoft.Practices.EnterpriseLibrary.Common.Configuration
{
    public class XmlSectionHandler : IConfigurationSectionHandler
    {
        public object Create(object parent, object configContext, XmlNode section)
        {
            // This hands back the raw XML node, where Enterprise Library reads these sections into
            // typed settings classes.
            return section;
        }

        internal static XmlNode Load(string sectionName)
        {
            XmlNode section = ConfigurationManager.GetSection(sectionName) as XmlNode;
            if (section == null)
            {
                throw new ConfigurationErrorsException("The configuration section '" + sectionName + "' is missing.");
            }
            return section;
        }

        internal static string Attribute(XmlNode node, string name, string defaultValue)
        {
            XmlAttribute attribute = node.Attributes[name];
            return attribute == null ? defaultValue : attribute.Value;
        }
    }
}
