// Stand-in for the remote services: the address the connection monitor probes; a GET answers 200.
using System.Net;
using System.Text;

namespace UploadServiceStandIn
{
    internal static class Ping
    {
        public static void Answer(HttpListenerContext context)
        {
            byte[] body = Encoding.ASCII.GetBytes("OK");
            context.Response.ContentType = "text/plain";
            context.Response.OutputStream.Write(body, 0, body.Length);
        }
    }
}
