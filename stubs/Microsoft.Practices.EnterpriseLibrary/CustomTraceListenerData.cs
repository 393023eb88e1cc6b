// Stand-in for Enterprise Library Logging: marks a listener that is configured as a custom trace listener
// (built with its default constructor; name and formatter come from its <listeners> entry).
namespace Microsoft.Practices.EnterpriseLibrary.Logging.Configuration
{
    public class CustomTraceListenerData
    {
    }
}
