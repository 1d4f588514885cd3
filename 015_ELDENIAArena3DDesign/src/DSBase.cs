using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    /// <summary>
    /// Base class for all Design Studio objects
    /// </summary>
    /// <remarks>
    /// DSBase extends StreamableObject to add methods for Design Studio specific data management
    /// </remarks>
    public abstract class DSBase : StreamableObject
    {
        /// <summary>
        /// Gets the id of the root design object that owns this object
        /// </summary>
        public string OwnerID
        {
            // Reads through ObjectOwner with no null check, so this throws if the object has not
            // been attached to an owning design object.
            get { return this.ObjectOwner.ID; }
        }
    }
}
