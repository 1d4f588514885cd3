namespace SoapExtensions
{
    using System;
    using System.Web.Services.Protocols;
    using TorvaZa.SolviTo.FTACore;

    /// <summary>
    /// Marks a web method whose SOAP messages and request headers are written to a log file
    /// by the <see cref="TraceSoapExtension"/>.
    /// </summary>
    [AttributeUsage(AttributeTargets.Method)]
    internal class TraceExtensionAttribute : SoapExtensionAttribute
    {
        private int _priority;
        /// <summary>
        /// Default log path, used when the attribute is applied without a file name; GetInitializer
        /// hands it to each extension instance.
        /// </summary>
        private string _fileName = @"C:\SoapLog.txt";

        public TraceExtensionAttribute()
        {
        }

        /// <summary>
        /// The given path replaces the default; it is not checked, so a null or empty name reaches
        /// FileStream only when logging runs.
        /// </summary>
        public TraceExtensionAttribute(string fileName)
        {
            _fileName = fileName;
        }

        /// <summary>
        /// This property returns the System.Type of your SOAP Extension - 
        /// the CLR will use this information to instantiate your SOAP Extension. 
        /// </summary>
        public override Type ExtensionType
        {
            get { return typeof(TraceSoapExtension); }
        }

        /// <summary>
        /// This is the Priority of the SOAP Extension, and the ASMX infrastructure uses this property to 
        /// sort your Soap Extension for multiple installed Soap Extensions in machine.config or application level 
        /// web.config.
        /// </summary>
        public override int Priority
        {
            // Zero unless set; extensions with a lower value run closer to the wire.
            get { return _priority; }
            set { _priority = value; }
        }

        /// <summary>
        /// The path of the log file the SOAP Extension writes to.
        /// </summary>
        public string FileName
        {
            get { return _fileName; }
            set { _fileName = value; }
        }
    }
}
