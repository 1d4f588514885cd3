using System;
using System.DirectoryServices;
using System.Xml;
using System.Collections;
using System.Management;


using SolviTo.WFCU;
using SolviTo.WFCU.Utility;

namespace IISHelpers
{
    /// <summary>
    /// One site binding: the site name plus IP, port and host split from an "ip:port:host" binding
    /// string.
    /// </summary>
    public class ServerWrapper
    {
        private static readonly char[] delims = new Char[] { ':' };

        string _host = "";
        string _ip = "";
        ushort _port;
        string _name = "";

        public ushort Port
        {
            get { return _port; }
        }

        public string Host
        {
            get { return _host; }
        }

        public string IP
        {
            get { return _ip; }
        }

        public string Name
        {
            get { return _name; }
        }

        ServerWrapper(System.DirectoryServices.DirectoryEntry de)
        {
            _name = FetchProperty(de, "ServerComment");
        }

        ServerWrapper(string name)
        {
            _name = name;
        }

        /// <summary>
        /// A site whose property has no value throws NullReferenceException here.
        /// </summary>
        static string FetchProperty(System.DirectoryServices.DirectoryEntry de, string propName)
        {
            return de.Properties[propName].Value.ToString();
        }



        /// <summary>
        /// Reads applicationHost.config on Vista or later and the IIS metabase otherwise. Returns
        /// an empty array, never null, when no binding is found.
        /// </summary>
        public static ServerWrapper[] CreateWrapperArray()
        {
            WindowsVersionVerifier WinVerifier = new WindowsVersionVerifier();

            if (WinVerifier.IsWindowsVistaOrGreater())
            {
                return CreateVistaWrapperArray();
            }

            return CreateWrapperArray(new
                DirectoryEntry("IIS://localhost/w3svc"));
        }

        /// <summary>
        /// Only IIsWebServer children are read, and each ServerBindings entry becomes its own
        /// wrapper.
        /// </summary>
        static ServerWrapper[] CreateWrapperArray(System.DirectoryServices.DirectoryEntry rootDE)
        {
            ArrayList al = new ArrayList();
            ServerWrapper[] results = new ServerWrapper[0];
            ServerWrapper sw = null;


            //loop through all children under the DirectoryEntry 
            // w3svc's immediate child nodes will be "virtual directories". Each virtual directory will
            // represent a unique website along with many other IIS settings. 
            foreach (DirectoryEntry vd in rootDE.Children)
            {
                if (string.Compare(vd.SchemaClassName, "IIsWebServer") == 0)
                {
                    //ServerBindings property specifies the "IP address:port:host header name"
                    // combination for a website. 
                    PropertyValueCollection pvc = vd.Properties["ServerBindings"];
                    foreach (string bind in pvc)
                    {
                        sw = new ServerWrapper(vd);
                        //break apart the binding info
                        string[] bindings = bind.Split(delims);
                        sw._ip = bindings[0];
                        // UInt16.Parse throws on an empty or non-numeric port or on values above
                        // 65535, which ends the whole enumeration.
                        sw._port = UInt16.Parse(bindings[1]);
                        sw._host = bindings[2];
                        al.Add(sw);
                    }
                }
            }
            if (al.Count > 0)
            {
                // sw is the last wrapper added and is used only for its type. It is non-null
                // whenever al has items.
                results = (ServerWrapper[])al.ToArray(sw.GetType());
            }
            return results;
        }

        /// <summary>
        /// Only http and https bindings are kept, and the protocol comparison is case-sensitive.
        /// </summary>
        static ServerWrapper[] CreateVistaWrapperArray()
        {
            ArrayList al = new ArrayList();
            ServerWrapper[] results = new ServerWrapper[0];
            ServerWrapper sw = null;


            // Receives the redirection state from the disable call so the revert below can restore
            // it.
            IntPtr ptrValue;
            // Vista path doesn't exist if on 64 bit because it's metabase based, so we don't need to revert,
            // this is essentially a null for 32 bit systems.
            ptrValue = new IntPtr();


            // Test to see if this is a 64 bit system.
            if (Wow64RedirectionHelper.Is64BitOS())
            {
                // Disable the file system redirector.
                Wow64RedirectionHelper.Wow64DisableWow64FsRedirection(ref ptrValue);
            }

            try
            {


            XmlDocument xDoc = new XmlDocument();

            // Load the configuration file into the document

            string sPath = System.Environment.SystemDirectory;
            // With redirection off, a 32-bit process on a 64-bit OS opens the System32 copy of
            // this file rather than the SysWOW64 one.
            sPath += "\\INETSRV\\Config\\applicationHost.config";

            xDoc.Load(sPath);


            //get a list of siteNode's xml elements
            XmlNodeList siteNodes = xDoc.DocumentElement.SelectNodes("system.applicationHost/sites/site");

            foreach (XmlNode siteNode in siteNodes)
            {
                //Get the site name
                XmlAttribute siteAttribute = siteNode.Attributes["name"];
                string siteName = siteAttribute.Value;

                //get a list of bindings for this site. Since we are interested in just IIS hosting configuration
                // ignore anything that's not hosted on http and https
                XmlNodeList bindingNodes = siteNode.SelectNodes("bindings/binding");

                foreach (XmlNode bindingNode in bindingNodes)
                {
                    XmlAttribute bindingInfo = bindingNode.Attributes["bindingInformation"];
                    XmlAttribute protocol = bindingNode.Attributes["protocol"];

                    if ((protocol.Value == "http") || (protocol.Value == "https"))
                    {
                        string bind = bindingInfo.Value;

                        //build a new ServerWrapper
                        sw = new ServerWrapper(siteName);
                        string[] bindings = bind.Split(delims);
                        sw._ip = string.Join(":", bindings, 0, bindings.Length - 2);
                        // For example, "*:80:" gives IP "*", port 80 and host "".
                        sw._port = UInt16.Parse(bindings[bindings.Length - 2]);
                        sw._host = bindings[bindings.Length - 1];
                        al.Add(sw);

                    }



                }



            }//End Foreach

            if (al.Count > 0)
            {
                results = (ServerWrapper[])al.ToArray(sw.GetType());
            }
            }
            finally
            {
            if (Wow64RedirectionHelper.Is64BitOS())
            {
                // Revert the redirection to the old pointer (undo the diable from above).
                Wow64RedirectionHelper.Wow64RevertWow64FsRedirection(ptrValue);
            }
            }

            return results;
        }
    }
}
