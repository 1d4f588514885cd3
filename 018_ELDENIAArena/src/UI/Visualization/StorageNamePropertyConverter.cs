using System.ComponentModel.Design.Serialization;
using System.Design;
using System.ComponentModel.Design;
using ELDENIA.Arena.SimanDataProvider;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// This PropertyConverter will return a list of all the Storage names
    /// in the Arena model.
    /// </summary>
    internal class StorageNamePropertyConverter : NamePropertyConverter
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="StorageNamePropertyConverter"/> class.
        /// </summary>
        public StorageNamePropertyConverter()
        {
            
        }

        /// <summary>
        /// Gets the type of the object which is interested by this converter.
        /// </summary>
        /// <returns>The object type.</returns>
        protected override SimanObjectSpace GetObjectType()
        {
            // The storage converter differs from the other name converters in this returned space
            // alone; changing it would make the property's list show other model objects.
            return SimanObjectSpace.StoragesList;
        }
    }
}
