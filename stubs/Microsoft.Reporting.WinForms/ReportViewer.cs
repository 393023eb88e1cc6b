// Stand-in for Microsoft.Reporting.WinForms: no report engine; the viewer lists the report's parameters and the rows of its
// data sources, and raises SubreportProcessing for each subreport its definition (.rdlc, an embedded resource) names.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml.Linq;

namespace Microsoft.Reporting.WinForms
{
    public enum DisplayMode { Normal, PrintLayout }

    public class ReportParameter
    {
        public ReportParameter()
        {
            Values = new List<string>();
        }

        public ReportParameter(string name, string value) : this()
        {
            Name = name;
            Values.Add(value);
        }

        public string Name { get; set; }

        public List<string> Values { get; private set; }
    }

    public class ReportParameterCollection : List<ReportParameter>
    {
        public ReportParameter this[string name]
        {
            get { return Find(p => p.Name == name); }
        }
    }

    public class ReportDataSource
    {
        public ReportDataSource()
        {
        }

        public ReportDataSource(string name, object value)
        {
            Name = name;
            Value = value;
        }

        public string Name { get; set; }

        public object Value { get; set; }
    }

    public class ReportDataSourceCollection : List<ReportDataSource>
    {
        /// <summary>The data source with the name, or Nothing.</summary>
        public ReportDataSource this[string name]
        {
            get { return Find(d => d.Name == name); }
        }
    }

    public class SubreportProcessingEventArgs : EventArgs
    {
        public SubreportProcessingEventArgs(string reportPath, ReportParameterCollection parameters)
        {
            ReportPath = reportPath;
            Parameters = parameters;
            DataSources = new ReportDataSourceCollection();
        }

        public string ReportPath { get; private set; }

        public ReportParameterCollection Parameters { get; private set; }

        public ReportDataSourceCollection DataSources { get; private set; }
    }

    public delegate void SubreportProcessingEventHandler(object sender, SubreportProcessingEventArgs e);

    /// <summary>A report processed locally: its definition, parameters and data sources.</summary>
    public class LocalReport
    {
        private static readonly Regex Reference = new Regex(@"^=\s*(Fields|Parameters)!(\w+)\.Value\s*$");
        private readonly ReportParameterCollection _parameters = new ReportParameterCollection();

        public LocalReport()
        {
            DataSources = new ReportDataSourceCollection();
        }

        public event SubreportProcessingEventHandler SubreportProcessing;

        public ReportDataSourceCollection DataSources { get; private set; }

        public string ReportEmbeddedResource { get; set; }

        public string DisplayName { get; set; }

        /// <summary>
        /// Parameters are stored by name without being checked against the definition, so a name
        /// the report does not declare is kept; the real LocalReport rejects such a parameter.
        /// </summary>
        public void SetParameters(IEnumerable<ReportParameter> parameters)
        {
            foreach (ReportParameter parameter in parameters)
            {
                _parameters.RemoveAll(p => p.Name == parameter.Name);
                _parameters.Add(parameter);
            }
        }

        /// <summary>Writes the report as text: parameters, then each data source's rows with their subreports.</summary>
        internal string Render()
        {
            var text = new StringBuilder();
            text.AppendLine(DisplayName);
            text.AppendLine();
            RenderReport(LoadDefinition(ReportEmbeddedResource), DataSources, _parameters, text, string.Empty);
            return text.ToString();
        }

        private void RenderReport(XElement definition, ReportDataSourceCollection dataSources, ReportParameterCollection parameters, StringBuilder text, string indent)
        {
            if (indent.Length == 0)
            {
                foreach (ReportParameter parameter in parameters)
                {
                    text.AppendLine(parameter.Name + ": " + string.Join(", ", parameter.Values));
                }
            }
            List<XElement> subreports = definition == null ? new List<XElement>() : definition.Descendants().Where(e => e.Name.LocalName == "Subreport").ToList();
            foreach (ReportDataSource dataSource in dataSources)
            {
                if (indent.Length == 0)
                {
                    text.AppendLine();
                }
                text.AppendLine(indent + "[" + dataSource.Name + "]");
                List<XElement> rowSubreports = subreports.Where(s => DataSetOf(s) == dataSource.Name).ToList();
                foreach (object row in Rows(dataSource.Value))
                {
                    text.AppendLine(indent + "  " + RowText(row));
                    foreach (XElement subreport in rowSubreports)
                    {
                        RenderSubreport(subreport, row, parameters, text, indent + "    ");
                    }
                }
            }
            foreach (XElement subreport in subreports.Where(s => dataSources[DataSetOf(s) ?? string.Empty] == null))
            {
                text.AppendLine();
                RenderSubreport(subreport, null, parameters, text, indent + "  ");
            }
        }

        private void RenderSubreport(XElement subreport, object row, ReportParameterCollection parentParameters, StringBuilder text, string indent)
        {
            string reportName = Child(subreport, "ReportName");
            var parameters = new ReportParameterCollection();
            XElement parameterList = subreport.Elements().FirstOrDefault(e => e.Name.LocalName == "Parameters");
            if (parameterList != null)
            {
                foreach (XElement parameter in parameterList.Elements())
                {
                    parameters.Add(new ReportParameter((string)parameter.Attribute("Name"), Evaluate(Child(parameter, "Value"), row, parentParameters)));
                }
            }
            var args = new SubreportProcessingEventArgs(reportName, parameters);
            SubreportProcessing?.Invoke(this, args);
            text.AppendLine(indent + "(" + reportName + ")");
            RenderReport(LoadDefinition(SiblingResource(reportName)), args.DataSources, parameters, text, indent);
        }

        private static string Evaluate(string expression, object row, ReportParameterCollection parameters)
        {
            // Only =Fields!Name.Value and =Parameters!Name.Value are resolved, the latter to the
            // parent's first value or null; any other expression comes back as its text, where the
            // real engine would evaluate it.
            Match match = Reference.Match(expression ?? string.Empty);
            if (!match.Success)
            {
                return expression;
            }
            if (match.Groups[1].Value == "Parameters")
            {
                ReportParameter parameter = parameters[match.Groups[2].Value];
                return parameter == null || parameter.Values.Count == 0 ? null : parameter.Values[0];
            }
            PropertyDescriptor property = row == null ? null : TypeDescriptor.GetProperties(row).Find(match.Groups[2].Value, true);
            return property == null ? null : Convert.ToString(property.GetValue(row), CultureInfo.CurrentCulture);
        }

        /// <summary>The data set of the data region (the nearest element with a DataSetName) that holds the subreport.</summary>
        private static string DataSetOf(XElement subreport)
        {
            return subreport.Ancestors().Select(a => Child(a, "DataSetName")).FirstOrDefault(n => n != null);
        }

        private static string Child(XElement element, string name)
        {
            XElement child = element.Elements().FirstOrDefault(e => e.Name.LocalName == name);
            return child == null ? null : child.Value.Trim();
        }

        private static IEnumerable Rows(object value)
        {
            return value == null ? new object[0] : ListBindingHelper.GetList(value) as IEnumerable ?? new[] { value };
        }

        private static string RowText(object row)
        {
            var fields = new List<string>();
            foreach (PropertyDescriptor property in TypeDescriptor.GetProperties(row))
            {
                if (property.PropertyType == typeof(string) || !typeof(IEnumerable).IsAssignableFrom(property.PropertyType))
                {
                    fields.Add(property.Name + "=" + Convert.ToString(property.GetValue(row), CultureInfo.CurrentCulture));
                }
            }
            return string.Join("  ", fields);
        }

        private string SiblingResource(string reportName)
        {
            string main = ReportEmbeddedResource ?? string.Empty;
            int extension = main.LastIndexOf('.');
            int folder = extension > 0 ? main.LastIndexOf('.', extension - 1) : -1;
            return main.Substring(0, folder + 1) + reportName + (extension > 0 ? main.Substring(extension) : ".rdlc");
        }

        private static XElement LoadDefinition(string resourceName)
        {
            // With no resource name or none found, only parameters and rows are written, without
            // subreports; the real LocalReport fails processing without its definition.
            if (string.IsNullOrEmpty(resourceName))
            {
                return null;
            }
            foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                if (assembly.IsDynamic)
                {
                    continue;
                }
                using (Stream stream = assembly.GetManifestResourceStream(resourceName))
                {
                    if (stream != null)
                    {
                        return XDocument.Load(stream).Root;
                    }
                }
            }
            return null;
        }
    }

    public class ReportViewer : UserControl
    {
        private readonly TextBox _page = new TextBox
        {
            Multiline = true,
            ReadOnly = true,
            ScrollBars = ScrollBars.Both,
            WordWrap = false,
            Dock = DockStyle.Fill,
            TabStop = false,
            HideSelection = true,
            BackColor = SystemColors.Window,
            Font = new Font(FontFamily.GenericMonospace, 9f),
        };

        public ReportViewer()
        {
            LocalReport = new LocalReport();
            Controls.Add(_page);
        }

        public LocalReport LocalReport { get; private set; }

        /// <summary>
        /// Only stored: this stub has no toolbar, so no refresh button is shown or hidden as in the
        /// real viewer.
        /// </summary>
        public bool ShowRefreshButton { get; set; }

        public DisplayMode DisplayMode { get; private set; }

        /// <summary>
        /// Only recorded; the page looks the same, unlike the real viewer, which switches to print
        /// preview.
        /// </summary>
        public void SetDisplayMode(DisplayMode mode)
        {
            DisplayMode = mode;
        }

        /// <summary>Processes the report again and shows the result.</summary>
        public void RefreshReport()
        {
            // Processing runs synchronously on the caller's thread; the real viewer processes in
            // the background and raises RenderingComplete.
            _page.Text = LocalReport.Render().Replace("\r\n", "\n").Replace("\n", Environment.NewLine);
            _page.Select(0, 0);
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Processes on load; the real viewer stays empty until RefreshReport is called.
            RefreshReport();
        }
    }
}
