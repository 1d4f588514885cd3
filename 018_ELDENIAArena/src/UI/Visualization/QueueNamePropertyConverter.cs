using System.ComponentModel.Design.Serialization;
using System.Design;
using System.ComponentModel.Design;
using ELDENIA.Arena.SimanDataProvider;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// This PropertyConverter will return a list of all the queue names in the 
    /// Arena model.
    /// </summary>
    internal class QueueNamePropertyConverter : NamePropertyConverter
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="QueueNamePropertyConverter"/> class.
        /// </summary>
        public QueueNamePropertyConverter()
        {
        }

        /// <summary>
        /// Gets the type of the object which is interested by this converter.
        /// </summary>
        /// <returns>The object type.</returns>
        protected override SimanObjectSpace GetObjectType()
        {
            // Only this returned space differs from the sibling name converters, so it alone makes
            // the list hold queue names rather than resources, stations or storages.
            return SimanObjectSpace.QueuesList;
        }
    }
}
