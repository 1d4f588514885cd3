using System;

namespace TorvaZa.SolviTo.FTACommon {
    /// <summary>
    /// Class which puts a PathElement object to work referring to a Flex license server.
    /// </summary>
    public partial class PathElementServer : PathElement {

        /// <summary>
        /// Inclusive port range accepted by PathList when it recognizes the "port@host" form; 1024
        /// and below are rejected.
        /// </summary>
        internal const int MinFLEXPort = 1025;
        internal const int MaxFLEXPort = 64000;

        // member data.
        protected ConnectionStatusValue  connectionStatus = ConnectionStatusValue.Pending;
        /// <summary>
        /// Both statuses start as Pending until something outside this class assigns a result.
        /// </summary>
        protected ServerStatusValue      serverStatus     = ServerStatusValue.Pending;

        /// <summary>
        /// Default Constructor.
        /// </summary>
        public PathElementServer () {
        }

        /// <summary>
        /// Constructor passing in member data.
        /// </summary>
        /// <param name="text"></param>
        /// <param name="alias"></param>
        /// <param name="selected"></param>
        public PathElementServer (string text, string alias, Boolean selected) : base (text, alias, selected) {
        }

        /// <summary>
        /// Test a path for format and syntax according to SolviTo logical name 
        /// standards. Returns exceptional case if String is not valid.
        /// </summary>
        /// <param name="serverName">The server name to test</param>
        /// <returns>If valid, returns ValidationError.None. Returns other ValidationError if it fails.</returns>
        public override  PathElement.ValidationError Validate (string serverName) {
            return ValidateServerName (serverName);
        }
        /// <summary>
        /// clone this object.
        /// </summary>
        /// <returns></returns>
        public override PathElement Clone () {
            // Unlike the local clone, this also copies both status values, so a cloned list keeps
            // what the last check found.
            return new PathElementServer {
                alias = this.alias,
                text  = this.text,
                selected = this.selected,
                serverStatus = this.serverStatus,
                connectionStatus = this.connectionStatus,
            };
        }

        /// <summary>
        /// Try to clean it up
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public override string Clean(string path) {
            if (null == path) {
                return string.Empty;
            }
            // Strips the "@" marker that FullPath puts in front of server names, so "@host" and
            // "host" compare equal. A null input becomes empty rather than throwing.
            return path.Trim().TrimStart('@');
        }

        /// <summary>
        /// Compares two server paths for all intents and purposes as pointing to the same place.
        /// this can be expanded to check the server port and IP address, but for now they
        /// must be named the same way.
        /// </summary>
        public override bool EquivalentDestination (string otherPath) {
            // Only the other side is cleaned; this.Text is assumed to be stored without the "@"
            // marker. The match is on name only and ignores case, with no address resolution.
            return 0 == string.Compare (this.Text, Clean(otherPath), true);
        }

        /// <summary>
        /// Returns true if this path points to the same place as another path.
        /// </summary>
        /// <param name="otherElement"></param>
        /// <returns></returns>
        public override bool EquivalentDestination (PathElement otherElement) {
            PathElementServer server = otherElement as PathElementServer;
            if (null != server) {
                return EquivalentDestination (server.Text);
            } 
            return false;
        }

        /// <summary>
        /// Accessor for the connection status of this path.
        /// </summary>
        public override ConnectionStatusValue ConnectionStatus {
            get { return this.connectionStatus; }
            set { this.connectionStatus = value; }
        }

        /// <summary>
        /// Accessor for the server status of this path.
        /// </summary>
        public override ServerStatusValue ServerStatus {
            get { return this.serverStatus; }
            set { this.serverStatus = value; }
        }
    }
}
