using System;

namespace TorvaZa.SolviTo.FTACommon {
    /// <summary>
    /// One element of a FlexServerPath: a local folder (PathElementLocal) or a license
    /// server (PathElementServer), with the alias shown to the user and its selection state.
    /// </summary>
    public abstract class PathElement {

        /// <summary>
        /// Result of checking the text of an element. None (also named Success) means it passed.
        /// </summary>
        public enum ValidationError {
            None = 0,
            Success = None,
            NullError,
            IllegalCharacters,
            IllegalPortNumber,
            OverallPathElementTooLong,
            OverallPathElementTooShort,
            PathElementTooLong,
            PathElementTooShort
        }

        /// <summary>
        /// Whether the computer named by the element could be reached.
        /// </summary>
        public enum ConnectionStatusValue {
            [LocalizedDescription("Pending")]
            Pending,
            [LocalizedDescription("Not applicable")]
            NotApplicable,
            [LocalizedDescription("Connected")]
            Connected,
            [LocalizedDescription("Computer not found")]
            ComputerNotFound,
            [LocalizedDescription("Ping failed")]
            PingFailed,
            [LocalizedDescription("Unknown")]
            Unknown
        }

        /// <summary>
        /// Whether the license server named by the element is running.
        /// </summary>
        public enum ServerStatusValue {
            [LocalizedDescription("Pending")]
            Pending,
            [LocalizedDescription("Not applicable")]
            NotApplicable,
            [LocalizedDescription("Running")]
            Running,
            [LocalizedDescription("Stopped")]
            Stopped,
            [LocalizedDescription("Unknown")]
            Unknown
        }

        // member data.
        protected string  text;
        protected string  alias;
        protected Boolean selected;

        /// <summary>
        /// Default Constructor. The element is selected, with empty text and alias: PathList builds
        /// its elements from a path string this way, and such a string holds only the selected
        /// elements (FullPath) and no aliases.
        /// </summary>
        protected PathElement () {
            this.text = string.Empty;
            this.alias = string.Empty;
            this.selected = true;
        }

        /// <summary>
        /// Member data constructor.
        /// </summary>
        protected PathElement (string text, string alias, Boolean selected) {
            this.text = text;
            this.alias = alias;
            this.selected = selected;
        }

        /// <summary>
        /// The folder or server name.
        /// </summary>
        public string Text {
            get { return this.text; }
            set { this.text = value; }
        }

        /// <summary>
        /// The name shown to the user for this element.
        /// </summary>
        public string Alias {
            get { return this.alias; }
            set { this.alias = value; }
        }

        /// <summary>
        /// True when the element takes part in the search path.
        /// </summary>
        public Boolean Selected {
            get { return this.selected; }
            set { this.selected = value; }
        }

        public abstract ValidationError Validate (string path);
        public abstract PathElement Clone ();
        public abstract string Clean (string path);
        public abstract bool EquivalentDestination (string otherPath);
        public abstract bool EquivalentDestination (PathElement otherElement);
        public abstract ConnectionStatusValue ConnectionStatus { get; set; }
        public abstract ServerStatusValue ServerStatus { get; set; }
        public abstract bool IsLocalDefault { get; }
        public abstract bool IsHiddenElement { get; }

        /// <summary>
        /// Text of the connection status for display.
        /// </summary>
        public string ConnectionStatusString {
            get { return LocalizedDescriptionAttribute.DescriptionForObject (this.ConnectionStatus); }
        }

        /// <summary>
        /// Text of the server status for display.
        /// </summary>
        public string ServerStatusString {
            get { return LocalizedDescriptionAttribute.DescriptionForObject (this.ServerStatus); }
        }
    }
}
