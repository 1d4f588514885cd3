using System;
using System.IO;
using System.Web;
using System.Web.Hosting;

namespace SolvoTro.IxsaVex.Charting.Tests
{
    /// <summary>
    /// Serves a page of a site folder through the ASP.NET runtime in the site's own application
    /// domain (its bin folder holds this assembly and the charting library).
    /// </summary>
    public class WebHost : MarshalByRefObject
    {
        public static string Get(string site, string page)
        {
            string bin = Path.Combine(site, "bin");
            Directory.CreateDirectory(bin);
            foreach (string file in new[] { typeof(WebHost).Assembly.Location, typeof(Chart).Assembly.Location })
                File.Copy(file, Path.Combine(bin, Path.GetFileName(file)), true);
            WebHost host = (WebHost)ApplicationHost.CreateApplicationHost(typeof(WebHost), "/", site);
            return host.Process(page);
        }

        public string Process(string page)
        {
            StringWriter output = new StringWriter();
            HttpRuntime.ProcessRequest(new SimpleWorkerRequest(page, "", output));
            return output.ToString();
        }
    }
}
