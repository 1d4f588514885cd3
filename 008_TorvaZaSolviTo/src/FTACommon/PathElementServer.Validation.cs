using System;

namespace TorvaZa.SolviTo.FTACommon {
    /// <summary>
    /// Name checks of a license server element: "host" or "port@host", where host is a
    /// DNS name (labels of letters, digits and hyphens separated by dots).
    /// </summary>
    public partial class PathElementServer {

        internal const int MaxServerNameLength = 255;
        internal const int MaxServerNamePartLength = 63;

        /// <summary>
        /// Static version of Validate.
        /// </summary>
        /// <param name="serverName">The server name to test</param>
        /// <returns>ValidationError.None when the name passes.</returns>
        public static PathElement.ValidationError ValidateServerName (string serverName) {
            if (null == serverName) {
                return ValidationError.NullError;
            }
            string host = serverName.Trim();
            int at = host.IndexOf('@');
            if (at >= 0) {
                int port;
                if (!int.TryParse(host.Substring(0, at), System.Globalization.NumberStyles.None, null, out port) ||
                    port < MinFLEXPort || port > MaxFLEXPort) {
                    return ValidationError.IllegalPortNumber;
                }
                host = host.Substring(at + 1);
            }
            if (host.Length == 0) {
                return ValidationError.OverallPathElementTooShort;
            }
            if (host.Length > MaxServerNameLength) {
                return ValidationError.OverallPathElementTooLong;
            }
            foreach (char c in host) {
                if (!(Char.IsLetterOrDigit(c) || c == '-' || c == '.' || c == '_')) {
                    return ValidationError.IllegalCharacters;
                }
            }
            foreach (string part in host.Split('.')) {
                if (part.Length == 0) {
                    return ValidationError.PathElementTooShort;
                }
                if (part.Length > MaxServerNamePartLength) {
                    return ValidationError.PathElementTooLong;
                }
            }
            return ValidationError.None;
        }

        /// <summary>
        /// A server is never the local default folder.
        /// </summary>
        public override bool IsLocalDefault {
            get { return false; }
        }

        /// <summary>
        /// A server is never the hidden dongle folder.
        /// </summary>
        public override bool IsHiddenElement {
            get { return false; }
        }
    }
}
