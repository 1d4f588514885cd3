using System;

namespace ELDENIA.ADK.UI.Logging
{
    /// <summary>
    /// Represents registration tabular log item.
    /// </summary>
    public class RegistrationLogItem : TabularLogItem
    {
        #region Constants

        /// <summary>Columns count</summary>
        protected const int COLUMNS_COUNT = 4;

        /// <summary>Colored log - column package</summary>
        public const int COLUMN_PACKAGE = 0;
        /// <summary>Colored log - column assembly</summary>
        public const int COLUMN_ASSEMBLY = 1;
        /// <summary>Colored log - column description</summary>
        public const int COLUMN_DESCRIPTION = 2;
        /// <summary>Colored log - column details</summary>
        public const int COLUMN_DETAILS = 3;

        #endregion Constants

        #region Constructors
        
        /// <summary>
        /// Constructor
        /// </summary>
        public RegistrationLogItem(string package, string assembly, string description, Exception ex)
            : base(package, assembly, description, GetExceptionString(ex))
        {}

		/// <summary>
		/// Constructor
		/// </summary>
		public RegistrationLogItem(string package, string assembly, string description, string details)
			: base(package, assembly, description, details)
		{ }

        #endregion Constructors
		
        #region Properties

        /// <summary>
        /// Package of the item.
        /// </summary>
        public string Package
        {
            // Column indices follow the order of the base constructor arguments: package,
            // assembly, description, details.
            get { return ColumnValues[COLUMN_PACKAGE] as string; }
        }

        /// <summary>
        /// Assembly of the item.
        /// </summary>
        public string Assembly
        {
            get { return ColumnValues[COLUMN_ASSEMBLY] as string; }
        }

        /// <summary>
        /// Description of the item.
        /// </summary>
        public string Description
        {
            get { return ColumnValues[COLUMN_DESCRIPTION] as string; }
        }

        /// <summary>
        /// Details of the item.
        /// </summary>
        public string Details
        {
            get { return ColumnValues[COLUMN_DETAILS] as string; }
        }

        #endregion Properties

        #region Private methods

        /// <summary>
        /// Only the innermost exception's message is logged. Outer wrapper messages and stack
        /// traces are dropped. A null exception gives null details.
        /// </summary>
        protected static string GetExceptionString(Exception ex)
        {
            string sException = null;   

            if (ex != null)
            {
                Exception ExceptionInner = ex;

                try
                {
                    // The walk follows InnerException all the way to the root.
                    while (ExceptionInner.InnerException != null)
                    {
                        ExceptionInner = ExceptionInner.InnerException;
                    }
                }
                catch
                {
                    // If walking the chain fails, the message of the outermost exception is used.
                    ExceptionInner = ex;
                }

                sException = ExceptionInner.Message;
            }

            return sException;
        }
        #endregion Private methods
    }
}
