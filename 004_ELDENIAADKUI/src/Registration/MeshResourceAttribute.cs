using System;
using System.Reflection;
using ELDENIA.ADK.UI.Registration.Elements;

//////////////////////////////////////////////////////////////////////////////
// Description       :
//
// Registration attributes related to new data model (componentframework). All these attributes are
// associated with the package/plugin/component-registration assembly.

namespace ELDENIA.ADK.UI.Registration
{
    //////////////////////////////////////////////////////////////////////////////
    // Description       :
    //
    // The mesh resource attribute allows the registration of 3D mesh 
    // resources.

    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public class MeshResourceAttribute : Attribute
    {
        /// <summary>
        /// All values are stored as given. The attribute does no registration or checking of its
        /// own.
        /// </summary>
        public string ResourceName { get; private set; }
        public string ID { get; private set; }
        public string[] Textures { get; private set; }

        public MeshResourceAttribute(string resName, string id, params string[] textures)
        {
            ResourceName = resName;
            ID = id;
            // With no textures passed, the params array is empty, not null.
            Textures = textures;
        }
    }
}
