using System.ComponentModel.Design.Serialization;
using System.Design;
using System.ComponentModel.Design;
using ELDENIA.Arena.SimanDataProvider;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// This PropertyConverter will return a list of all the entity type names in 
    /// the Arena model.
    /// </summary>
    internal class EntityNamePropertyConverter : NamePropertyConverter
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="EntityNamePropertyConverter"/> class.
        /// </summary>
        public EntityNamePropertyConverter()
        {
        }

        /// <summary>
        /// Gets the type of the object which is interested by this converter.
        /// </summary>
        /// <returns>The object type.</returns>
        protected override SimanObjectSpace GetObjectType()
        {
            // EntityTypes, not individual entities, is what this converter returns, so the list is
            // meant to hold entity type names; siblings differ only in this value.
            return SimanObjectSpace.PicturesList;
        }
    }
}
