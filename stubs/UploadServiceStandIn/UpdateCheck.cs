// Stand-in for the remote update service: GET /UpdateService?product=<name>&version=<v> answers the latest release of the
// product as <UpdateInfos> XML, read from <recordsFolder>/Updates/<product>.xml (UpdateVersion, URL, RemindInDays); 404 if none.
using System.IO;
using System.Net;

namespace UploadServiceStandIn
{
    internal static class UpdateCheck
    {
        public static void Answer(HttpListenerContext context)
        {
            string product = context.Request.QueryString["product"] ?? string.Empty;
            string release = Path.Combine(Path.Combine(StandInHost.RecordsFolder, "Updates"), Path.GetFileName(product) + ".xml");
            if (product.Length == 0 || !File.Exists(release))
            {
                context.Response.StatusCode = 404;
                return;
            }
            byte[] body = File.ReadAllBytes(release);
            context.Response.ContentType = "text/xml";
            context.Response.OutputStream.Write(body, 0, body.Length);
        }
    }
}
