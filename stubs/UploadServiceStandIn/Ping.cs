// Stand-in for the remote services: the address the connection monitor probes; a GET answers 200. While
// <recordsFolder>/ProxyLogin.txt holds "user:password" it acts as a proxy that asks for that login: 407 until a
// request brings it.
using System;
using System.IO;
using System.Net;
using System.Text;

namespace UploadServiceStandIn
{
    internal static class Ping
    {
        public static void Answer(HttpListenerContext context)
        {
            string login = Path.Combine(StandInHost.RecordsFolder, "ProxyLogin.txt");
            if (File.Exists(login) && context.Request.Headers["Proxy-Authorization"] != "Basic " + Convert.ToBase64String(File.ReadAllBytes(login)))
            {
                context.Response.StatusCode = 407;
                context.Response.AddHeader("Proxy-Authenticate", "Basic realm=\"stand-in\"");
                return;
            }
            byte[] body = Encoding.ASCII.GetBytes("OK");
            context.Response.ContentType = "text/plain";
            context.Response.OutputStream.Write(body, 0, body.Length);
        }
    }
}
