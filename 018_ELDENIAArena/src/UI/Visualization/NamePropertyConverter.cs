/*
 * Gives a property grid an editable drop-down of names read from the current simulation model for
 * one kind of model object. The names are cached and sorted. They are reloaded only when the
 * model's last-modified time differs from the time of the last successful load, which InitNameList
 * checks both on construction and on every request for standard values. Subclasses choose the
 * object kind by overriding GetObjectType, and typed text passes through unchanged as a string.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Collections.Generic;

using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.SimanDataProvider;

namespace ELDENIA.Arena.UI.Visualization
{
    class NamePropertyConverter : TypeConverter
    {
        DateTime m_TimeStamp = DateTime.MinValue; // Time stamp of the model name cache
        List<string> m_Names = new List<string>(); // Provided name list

        public NamePropertyConverter()
            : base()
        {
            InitNameList();
        }

        /// <summary>
        /// Overriding this changes which model objects supply the names; the base class uses
        /// BeginList.
        /// </summary>
        protected virtual SimanObjectSpace GetObjectType()
        {
            return SimanObjectSpace.BeginList;
        }

        /// <summary>
        /// Initializes name list
        /// </summary>
        void InitNameList()
        {
            ArenaServiceProvider serviceProvider = ArenaServiceProvider.Instance;
            // Without a model the list is emptied, but the stored timestamp is kept.
            if (serviceProvider.Model == null)
            {
                m_Names.Clear();
                return;
            }
            // Check time stamp then refresh list
            DateTime lastModifiedDateTime = serviceProvider.Model.LastModifiedDateTime;
            if (lastModifiedDateTime != m_TimeStamp)
            {
                m_Names.Clear();
                // Failures are swallowed and the timestamp is not advanced, so the next request
                // retries the load; meanwhile the list may be left empty.
                try
                {
                    List<string> names = serviceProvider.GetSimanObjectNameList(GetObjectType());
                    if (names != null)
                    {
                        m_Names.AddRange(names);
                        m_Names.Sort();
                    }
                    m_TimeStamp = lastModifiedDateTime;
                }
                catch
                { }
            }
        }

        protected List<string> GetStandardValuesList(ITypeDescriptorContext context)
        {
            InitNameList();
            return m_Names;
        }

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context) 
        {
            try
            {
                List<string> nameList = GetStandardValuesList(context);
                if ((nameList != null) && (nameList.Count > 0))
                {
                    // An empty list gives null instead of an empty collection.
                    return new StandardValuesCollection(nameList.ToArray());
                }
            }
            catch (Exception issue)
            {
                // Only the inner message is carried over; the original exception is not attached.
                throw new Exception("Internal error in GetStandardValues method:" + issue.Message);
            }
            return null;
        }
        
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            // False lets the user type a name that is not in the list.
            return false;
        }
        public override bool CanConvertFrom(ITypeDescriptorContext context,Type sourceType)
        {
            if (sourceType == typeof(string))
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            if (value is String)
            {
                return (string)value;
            }
            return base.ConvertFrom(context, culture, value);
        }
     }
}
