namespace ELDENIA.ADK.UI.CrossReferenceServices
{
    /// <summary>
    /// RowValues encapsulates the array of strings that represent a row in a result gathered by the
    /// cross reference service 'controller'.
    /// </summary>
    public class RowValues
    {
        protected string[] m_values;

        /// <summary>
        /// The array is stored by reference. With no arguments it is empty and any index throws; an
        /// explicit null makes every index throw.
        /// </summary>
        public RowValues(params string[] values)
        {
            m_values = values;
        }

        public string this[int index]  
        {
            get { return this.Values[index]; } 
        }

        public string[] Values 
        {
            get { return m_values; }	
        }

    }
}
