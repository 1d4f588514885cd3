// Stand-in for the licensing SOAP web service (Challenge, ActQuery, ActActivation, ActAcknowledge, RhstRehost) that
// the activation manager's FTACore talks to. It can't be had here; this one listens on loopback only and refuses
// every request: the request header's password is never one it accepts, so each operation answers with its
// "PasswordInvalid" status in the shape the client's proxy reads.
// Start: mono LicensingWebServiceStandIn.exe [port]   (default 8080, the client's SOAP-trace address)
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Xml;

namespace LicensingWebServiceStandIn
{
    public static class Program
    {
        private const string ServiceNamespace = "http://licensingws.software.vendor.example/v01/";

        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8080;
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add(string.Format("http://localhost:{0}/", port));
            listener.Prefixes.Add(string.Format("http://127.0.0.1:{0}/", port));
            listener.Start();
            Console.WriteLine("licensing web service stand-in listening on 127.0.0.1:{0}", port);
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                try
                {
                    Answer(context);
                }
                catch (Exception e)
                {
                    Console.WriteLine("request failed: {0}", e.Message);
                }
                context.Response.Close();
            }
        }

        /// <summary>
        /// The operation is the body's first element (or the SOAPAction); the answer is its
        /// refusal.
        /// </summary>
        public static void Answer(HttpListenerContext context)
        {
            string request;
            using (StreamReader reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
            {
                request = reader.ReadToEnd();
            }
            string operation = Operation(request, context.Request.Headers["SOAPAction"]);
            Console.WriteLine("{0}: refused", operation);
            byte[] body = Encoding.UTF8.GetBytes(Refusal(operation));
            context.Response.StatusCode = 200;
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = body.Length;
            context.Response.OutputStream.Write(body, 0, body.Length);
        }

        public static string Operation(string request, string soapAction)
        {
            try
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(request);
                XmlNamespaceManager ns = new XmlNamespaceManager(doc.NameTable);
                ns.AddNamespace("soap", "http://schemas.xmlsoap.org/soap/envelope/");
                XmlNode body = doc.SelectSingleNode("/soap:Envelope/soap:Body", ns);
                if (body != null && body.FirstChild != null)
                {
                    return body.FirstChild.LocalName;
                }
            }
            catch (XmlException)
            {
            }
            return (soapAction ?? string.Empty).Trim('"').Substring((soapAction ?? string.Empty).Trim('"').LastIndexOf('/') + 1);
        }

        public static string Refusal(string operation)
        {
            string result;
            switch (operation)
            {
                case "Challenge":
                    result = "<hStatusCode>PasswordInvalid</hStatusCode>";
                    break;
                case "ActAcknowledge":
                    result = "PasswordInvalid";
                    break;
                default:
                    result = "<hGeneralStatusCode>PasswordInvalid</hGeneralStatusCode>";
                    break;
            }
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?>"
                + "<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>"
                + string.Format("<{0}Response xmlns=\"{1}\"><{0}Result>{2}</{0}Result></{0}Response>", operation, ServiceNamespace, result)
                + "</soap:Body></soap:Envelope>";
        }
    }
}
