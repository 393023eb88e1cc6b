// Stand-in for Enterprise Library Logging: fills the tokens {timestamp}, {severity}, {category}, {eventid},
// {title} and {message} of the template given in configuration.
using System;
using System.Globalization;

namespace Microsoft.Practices.EnterpriseLibrary.Logging.Formatters
{
    public class TextFormatter : ILogFormatter
    {
        private readonly string _template;

        public TextFormatter(string template)
        {
            _template = template;
        }

        public string Format(LogEntry log)
        {
            return _template
                .Replace("{timestamp}", log.TimeStamp.ToString("u", CultureInfo.InvariantCulture))
                .Replace("{severity}", log.Severity.ToString())
                .Replace("{category}", string.Join(", ", log.Categories))
                .Replace("{eventid}", log.EventId.ToString(CultureInfo.InvariantCulture))
                .Replace("{title}", log.Title)
                .Replace("{message}", log.Message);
        }
    }
}
