using System.ComponentModel.Design.Serialization;
using System.Design;
using System.ComponentModel.Design;
using ELDENIA.Arena.SimanDataProvider;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// This PropertyConverter will return a list of all the station names 
    /// in the Arena model.
    /// </summary>
    internal class StationNamePropertyConverter : NamePropertyConverter
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="StationNamePropertyConverter"/> class.
        /// </summary>
        public StationNamePropertyConverter()
        {
        }

        /// <summary>
        /// Gets the type of the object which is interested by this converter.
        /// </summary>
        /// <returns>The object type.</returns>
        protected override SimanObjectSpace GetObjectType()
        {
            // This value is all that separates the station converter from its siblings; returning
            // a different SimanObjectSpace member would offer names of another kind of object.
            return SimanObjectSpace.StationsList;
        }
    }
}
