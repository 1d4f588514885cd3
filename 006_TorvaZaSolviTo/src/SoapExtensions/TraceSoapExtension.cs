/*
 * Buffers each SOAP message in a memory stream, optionally appends it to a log file, and rewrites
 * the first dTimeStamp element of outgoing messages to match the clsRequestHeader timestamp.
 * ChainStream must run before ProcessMessage so that _oldStream and _newStream are set, and
 * Initialize stores the log path returned by either GetInitializer overload. Outgoing XML flows
 * from the serializer into _newStream, through WriteOutput, and on to _oldStream. Incoming XML is
 * copied by WriteInput from _oldStream into _newStream for the deserializer. Every log write is
 * gated by ShouldLog.
 */
namespace SoapExtensions
{
    using System;
    using System.IO;
    using System.Web.Services.Protocols;
    using System.Xml;
    using TorvaZa.SolviTo.FTACore;
    using TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws;

    /// <summary>
    /// Writes SOAP messages and request headers to a log file when SOAP tracing is enabled, and
    /// replaces the timestamp in outgoing messages with the one held by the request header.
    /// </summary>
    internal class TraceSoapExtension : SoapExtension
    {
        /// <summary>
        /// The stream passed to ChainStream, which carries the message to or from the wire.
        /// </summary>
        private Stream _oldStream;
        /// <summary>
        /// Buffer that the serializer writes into and the deserializer reads from; it is shared
        /// across stages, so its Position is rewound before reads.
        /// </summary>
        private Stream _newStream;
        private string _fileName;
        /// <summary>
        /// Static, so every instance shares it; ShouldLog requires both this flag and the
        /// application preference.
        /// </summary>
        private static bool _soapTrace = true;

        public TraceSoapExtension()
        {
        }

        /// <summary>
        /// SOAP Extensions use Streams to communicate the actual XML packet being sent across the wire; 
        /// In .NET a SOAP Extension has the opportunity to look at/modify the XML Request/Response. 
        /// </summary>
        public override Stream ChainStream(Stream stream)
        {
            // Returning a fresh MemoryStream makes the framework serialize into, and deserialize
            // from, this buffer, so the message can be read or changed before it moves on.
            _oldStream = stream;
            _newStream = new MemoryStream();
            return _newStream;
        }

        /// <summary>
        /// The ASMX infrastructure uses the return value of GetInitializer(LogicalMethodInfo, SoapExtensionAttribute) 
        /// to cache your SOAP Extension instances; implementations can use the LogicalMethodInfo and/or 
        /// SoapExtensionAttribute to create an object that can encapsulate the settings in Attribute in a way that helps the 
        /// SOAP Extension code make decisions in ProcessMessage(SoapMessage); here the file name of the attribute 
        /// is returned and later stored in the _fileName variable.
        /// </summary>
        public override object GetInitializer(LogicalMethodInfo methodInfo, SoapExtensionAttribute attribute)
        {
            return ((TraceExtensionAttribute) attribute).FileName;
        }

        /// <summary>
        /// Used when the extension is registered by type instead of by attribute; for a service
        /// type My.Service, the path becomes C:\My.Service.log.
        /// </summary>
        public override object GetInitializer(Type serviceType)
        {
            return @"C:\" + serviceType.FullName + ".log";
        }

        public override void Initialize(object initializer)
        {
            // Receives the cached value from either GetInitializer overload, which in both cases
            // is a log file path.
            _fileName = (string) initializer;
        }

        public override void ProcessMessage(SoapMessage message)
        {
            switch (message.Stage)
            {
                case SoapMessageStage.BeforeSerialize:
                    foreach (SoapHeader hdr in message.Headers)
                    {
                        var requestHeader = hdr as clsRequestHeader;
                        if (requestHeader != null)
                        {
                            WriteHeader(message, requestHeader);
                        }
                    }

                    break;
                // The serialized body now sits in _newStream, and nothing reaches the wire until
                // WriteOutput forwards it.
                case SoapMessageStage.AfterSerialize:
                    WriteOutput(message);
                    break;

                // The deserializer has not read anything yet, so the wire data must first be moved
                // into _newStream.
                case SoapMessageStage.BeforeDeserialize:
                    WriteInput(message);
                    break;
                // Incoming header objects are only filled in after deserialization, so they are
                // logged here.
                case SoapMessageStage.AfterDeserialize:
                    foreach (SoapHeader hdr in message.Headers)
                    {
                        var requestHeader = hdr as clsRequestHeader;
                        if (requestHeader != null)
                        {
                            WriteHeader(message, requestHeader);
                        }
                    }
                    break;
            }
        }

        public void WriteHeader(SoapMessage message, clsRequestHeader hdr)
        {
            if (!ShouldLog())
            {
                return;
            }

            using (var fs = new FileStream(_fileName, FileMode.Append, FileAccess.Write))
            {
                var sw = new StreamWriter(fs);
                string msgKind = (message is SoapServerMessage) ? "SoapResponse" : "SoapRequest";
                sw.WriteLine("-----" + msgKind + " at " + DateTime.Now);
                sw.WriteLine("  sCommsVersion={0}", hdr.sCommsVersion);
                sw.WriteLine("  sPassword={0}", "********");
                sw.WriteLine("  DateTime={0}", hdr.dTimeStamp.ToString("G"));
                // Ticks record the exact value, which the G format, with whole seconds only, does
                // not show.
                sw.WriteLine("  DateTimeTickCount={0}", hdr.dTimeStamp.Ticks.ToString());
                // The writer is never disposed, so this flush is what pushes its text into fs
                // before the using block closes it.
                sw.Flush();
            }
        }

        public void WriteOutput(SoapMessage message)
        {
            string oxml;
            string nxml;

            // Runs before any logging, so the log and the wire both get the rewritten XML.
            var dtConversion = DoDateTimeConversion(message, out oxml, out nxml);
            if (dtConversion)
            {
                Tracer.TraceVerbose("SoapExtension.WriteOutput : Converted DateTime from {0} to {1}", oxml, nxml);
            }

            // When DoDateTimeConversion changes nothing, it leaves _newStream at its end, so the
            // stream is rewound here.
            _newStream.Position = 0;
            if (ShouldLog())
            {
                using (var fs = new FileStream(_fileName, FileMode.Append, FileAccess.Write))
                using (var sw = new StreamWriter(fs))
                {
                    string msgKind = (message is SoapServerMessage) ? "SoapResponse" : "SoapRequest";
                    sw.WriteLine("----- {0} at {1} to {2}", msgKind, DateTime.Now, message.Url);
                    sw.WriteLine("  ----Action={0}", message.Action);

                    if (dtConversion)
                    {
                        sw.WriteLine(string.Format("  ------  Converted DateTime from {0} to {1}.", oxml, nxml));
                    }

                    sw.Flush();
                    // The buffer goes to the log and is then rewound, so the same bytes can be
                    // forwarded below.
                    Copy(_newStream, fs);
                    _newStream.Position = 0;
                }
            }

            // Forwarding happens whether or not logging is on.
            Copy(_newStream, _oldStream);
        }

        private bool DoDateTimeConversion(SoapMessage message, out string oxml, out string nxml)
        {
            oxml = nxml = string.Empty;
            _newStream.Position = 0;

            // A separate stream lets the StreamReader below dispose it without closing _newStream.
            var ms = new MemoryStream();
            Copy(_newStream, ms);

            ms.Position = 0;
            using (var sr = new StreamReader(ms))
            {
                var body = sr.ReadToEnd();

                var doc = new XmlDocument();
                // LoadXml throws an XmlException on a body that is not well-formed XML, and the
                // exception leaves ProcessMessage.
                doc.LoadXml(body);
                // Matching is by qualified name across the whole document, and only the first
                // match is read or changed.
                var nodes = doc.GetElementsByTagName("dTimeStamp");
                if (nodes != null && nodes.Count > 0)
                {
                    oxml = nodes[0].InnerXml;
                    DateTime date;
                    if (GetDateTimeFromHeader(message, out date))
                    {
                        // Seven fraction digits keep full tick precision. K adds Z for a Utc
                        // value, an offset such as +02:00 for a Local value, and nothing for an
                        // Unspecified one, so text differing only there still triggers a rewrite.
                        nxml = date.ToString("yyyy-MM-ddTHH:mm:ss.fffffffK", System.Globalization.CultureInfo.InvariantCulture);
                        if (oxml != nxml)
                        {
                            nodes[0].InnerXml = nxml;
                            var xmldoc = doc.InnerXml;

                            _newStream.Position = 0;
                            _newStream.SetLength(0);
                            // The length is cleared before writing, so a shorter text leaves no
                            // old tail in the stream.
                            var nsw = new StreamWriter(_newStream);
                            // nsw is left undisposed because disposing it would close _newStream,
                            // which WriteOutput still reads.
                            nsw.Write(xmldoc);
                            nsw.Flush();
                            _newStream.Position = 0;
                            return true;
                        }
                    }
                }
            }

            // Reached when there is no dTimeStamp element, no request header, or no change in
            // value; the stream is then left as it was.
            return false;
        }

        private bool GetDateTimeFromHeader(SoapMessage message, out DateTime time)
        {
            foreach (SoapHeader hdr in message.Headers)
            {
                var requestHeader = hdr as clsRequestHeader;
                if (requestHeader != null)
                {
                    time = requestHeader.dTimeStamp;
                    return true;
                }
            }

            // The fallback time is ignored by DoDateTimeConversion, which acts only on a true
            // result.
            time = DateTime.Now;
            return false;
        }

        public void WriteInput(SoapMessage message)
        {
            // Done before the ShouldLog check, so the deserializer always receives the incoming
            // message.
            Copy(_oldStream, _newStream);
            _newStream.Position = 0;

            if (!ShouldLog())
            {
                return;
            }

            using (var fs = new FileStream(_fileName, FileMode.Append, FileAccess.Write))
            using (var sw = new StreamWriter(fs))
            {
                // On the server an incoming message is the request; on the client it is the
                // response.
                string msgKind = (message is SoapServerMessage) ? "SoapRequest" : "SoapResponse";
                sw.WriteLine("----- {0} at {1} to {2}", msgKind, DateTime.Now, message.Url);
                sw.WriteLine("  ----Action={0}", message.Action);
                sw.Flush();
                _newStream.Position = 0;
                Copy(_newStream, fs);
                _newStream.Position = 0;
                Tracer.TraceVerbose("SoapExtension.WriteInput: stream length: {0}", _newStream.Length);
            }
        }

        private void Copy(Stream from, Stream to)
        {
            // Reads from the current position of from, so callers rewind first; the reader and
            // writer are not disposed, since that would close the wrapped streams.
            TextReader reader = new StreamReader(from);
            TextWriter writer = new StreamWriter(to);
            // WriteLine appends a line terminator, so the target ends one newline longer than the
            // source text.
            writer.WriteLine(reader.ReadToEnd());
            writer.Flush();
        }

        private bool ShouldLog()
        {
            // Evaluated at each write, so a change to the preference applies to the next message.
            return _soapTrace && Singleton<AppPreference>.SharedInstance.UseSoapExtensionTrace;
        }
    }
}
