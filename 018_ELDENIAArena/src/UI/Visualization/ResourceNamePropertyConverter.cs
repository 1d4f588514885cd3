using System.ComponentModel.Design.Serialization;
using System.Design;
using System.ComponentModel.Design;
using ELDENIA.Arena.SimanDataProvider;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// This PropertyConverter will return a list of all the resource names in 
    /// the Arena model.
    /// </summary>
    internal class ResourceNamePropertyConverter : NamePropertyConverter
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ResourceNamePropertyConverter"/> class.
        /// </summary>
        public ResourceNamePropertyConverter()
        {
        }

        /// <summary>
        /// Gets the type of the object which is interested by this converter.
        /// </summary>
        /// <returns>The object type.</returns>
        protected override SimanObjectSpace GetObjectType()
        {
            // The returned space is the only thing that sets this converter apart from the queue,
            // station, storage and entity converters; another member would list other names.
            return SimanObjectSpace.ResourcesList;
        }
    }
}
