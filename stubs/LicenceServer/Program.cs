// Stand-in for the licence server: a tiny HTTP listener on the address given on its command line
// (a loopback prefix such as http://127.0.0.1:8765/). It reads each request and refuses it with a
// one-line reason; it accepts no key, code or registration.
using System;
using System.IO;
using System.Net;
using System.Text;

namespace LicenceServer
{
    internal static class Program
    {
        private static void Main(string[] args)
        {
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add(args[0]);
            listener.Start();
            Console.WriteLine("Licence server stand-in listening on " + args[0]);

            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                new StreamReader(context.Request.InputStream).ReadToEnd();
                byte[] reply = Encoding.UTF8.GetBytes("<refused>This licence server stand-in refuses every request.</refused>");
                context.Response.ContentType = "text/xml";
                context.Response.OutputStream.Write(reply, 0, reply.Length);
                context.Response.Close();
            }
        }
    }
}
