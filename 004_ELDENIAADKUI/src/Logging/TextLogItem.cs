using System;
using ELDENIA.ADK.UI.Navigation;

namespace ELDENIA.ADK.UI.Logging
{
    /// <summary>
    /// This is very basic implementation that just display the logged Text
    /// </summary>
    public class TextLogItem : LogItemBase
    {
        #region Constructors
        /// <summary>
        /// Same as passing no navigation info, so children split from this text get none either.
        /// </summary>
        public TextLogItem(string message)
            : this(message, null)
        {
        }

        public TextLogItem(string message, NavigationInfo navigationInfo)
            : base(navigationInfo)
        {
            // Null and empty text both give an item with empty Text and no children.
            if (message != null && message != "")
            {
                ParseMessageText(message);
            }
            else
            {
                m_Text = "";
            }
        }

        /// <summary>
        /// default parameter loess constructor used by Core ADK only
        /// </summary>
        protected TextLogItem()
            : base(null)
        {
            m_Text = "";
        }
        #endregion // Constructors

        public override string Text
        {
            get { return m_Text; }
        }

        /// <summary>
        /// Calculates the Message by adding the Indentation
        /// </summary>
        public override string Message
        {
            get 
            {
                // this gets all hight level item and the children of that item are added later
                string message = m_IndentationString + Text;

                // get rest of the message from the children items
                if (m_Children != null && m_Children.Count > 0)
                {
                    // Every child must be a TextLogItem, because the foreach cast throws
                    // otherwise. Each child adds its own indented text and its own children, one
                    // line separator apart.
                    foreach (TextLogItem item in Children)
                    {
                        message += LINE_SEPARATOR + item.Message;
                    }
                }

                return message; 
            }
        }

        /// <summary>
        /// get or calculates and stores the number of rows the message (all the indented childs and their childs) spans over
        /// </summary>
        public override int RowCount
        {
            get 
            {
                // -1 marks "not yet counted". The count is worked out once, on first read, and
                // reused after that.
                if (m_RowCount == -1)
                {
                    CalculateRowCount();
                }

                return m_RowCount; 
            }
        }

        public virtual string[] TextRows
        {
            get { return null; }
        }

        public TextLogItem Parent
        {
            get { return m_Parent; }
        }

        public LogItemsCollection Children
        {
            get 
            {
                if (m_Children == null)
                {
                    m_Children = new LogItemsCollection();
                }

                return m_Children; 
            }
        }

        public int Indentation
        {
            get { return m_IndentationLevel; }
            set 
            { 
                // Negative levels are clamped to 0. The pad string is rebuilt on each set so that
                // Message picks it up.
                m_IndentationLevel = (value > 0)? value : 0;
                CalculateIndentationString();
            }
        }

        #region Protected/private Methods
        protected virtual void CalculateIndentationString()
        {
            m_IndentationString = "";
            for (int i = Indentation; i > 0; i--)
            {
                m_IndentationString += INDENTATION_PAD;
            }
        }
        
        private void CalculateRowCount()
        {
            m_RowCount = 1;

            string msg = Message;
            int index = 0;

            // Rows are separators plus one, so "a", separator, "\tb" gives 2. Stepping one
            // character past the match start keeps the search moving forward.
            while ((index = msg.IndexOf(LINE_SEPARATOR, index)) > -1)
            {
                // move to after separator
                index++;
                m_RowCount++;
            }
        }

        protected void ParseMessageText(string messageText)
        {
            int index = messageText.IndexOf(LINE_SEPARATOR);
            if (index > -1)
            {
                // the messageText ends with line separator - don't create child for this
                if (index == messageText.Length - LINE_SEPARATOR.Length)
                {
                    m_Text = messageText.Substring(0, messageText.Length - LINE_SEPARATOR.Length);
                }
                else // the message contains some other separator inside of it...use the first value as the text, the rest will be used in children
                {

                    // Split treats each character of LINE_SEPARATOR as its own delimiter. A
                    // multi-character separator therefore leaves empty entries between its
                    // characters, and the check below skips them.
                    string[] sa = messageText.Split(LINE_SEPARATOR.ToCharArray());
                    
                    m_Text = sa[0] == null? "" : sa[0];

                    if (sa.Length > 1)
                    {
                        for (int i = 1; i < sa.Length; i++)
                        {
                            if (sa[i] != "")
                            {
                                TextLogItem item = new TextLogItem(); // prevent ADK user from calling this constructor
                                item.SetTextInternal(sa[i]);

                                // A fresh item starts at level 0, so every child sits exactly one
                                // tab in, whatever this item's own level is.
                                item.Indentation = item.Indentation + 1;
                                if (this.NavigationInfo != null)
                                {
                                    item.NavigationInfo = this.NavigationInfo;
                                }

                                Children.Add(item);
                            }
                        }
                    }
                }
            }
            else
            {
                m_Text = messageText;
            }
        }

        internal void SetTextInternal(string text)
        {
            m_Text = text == null ? "" : text;
        }
        #endregion // Protected/private Methods

        public static TextLogItem[] CreateLogItems(string[] messages)
        {
            TextLogItem[] items = null;
            // Null or empty input returns null, not an empty array.
            if (messages != null && messages.Length > 0)
            {
                items = new TextLogItem[messages.Length];
                for (int i = 0; i < messages.Length ; i++ )
                {
                    items[i] = new TextLogItem(messages[i]);
                }
            }

            return items;
        }


        #region Members
        protected const string INDENTATION_PAD = "\t";
        protected string m_Text;
        protected int m_IndentationLevel;
        protected TextLogItem m_Parent;
        protected LogItemsCollection m_Children;
        protected int m_RowCount = -1;
        protected string m_IndentationString = "";
        #endregion // Members
    }
}
