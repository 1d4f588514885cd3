using System;
using System.Collections;
using System.Xml;
using System.Xml.Serialization;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Security.Cryptography;

using ELDENIA.DataStore;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// A design data object that stores the contents of a resource file
	/// </summary>
	/// <remarks>
	/// Most resource files used in Design Studio are mesh files that
	/// are used to visually represent objects in the 3d model. Resource files
	/// are uploaded to Design Studio and transmitted to Model Presenter along 
	/// with the other model data. Note that ResourceFile objects store the raw file data 
	/// in an embedded section within the model data file, they do not contain complex 
	/// hierarchies of data and relationships like Segment, Mesh, and other design data objects.  
	/// </remarks>
	public class ResourceFile : DSBase
	{
		#region PrivateMembers

		/// <summary>
		/// Xml schema type prefix. Identifies the type when serializing to Xml.
		/// </summary>
        public const string IdPrefix = "47";
        
		/// <summary>
		/// Built once when the type is first touched, so every ResourceFile shares one schema and
		/// every ID it issues carries the "47" prefix.
		/// </summary>
		private static TypePropertiesArray m_TypeProperties = SerializableObject.GetTypeProperties(typeof(ResourceFile), IdPrefix);

		#endregion PrivateMembers
        
        #region Properties
        
		/// <summary>
		/// Returns the schema definition for the ResourceFile type
		/// </summary>
		/// <remarks>
		/// The schema defines the object's data properties, owned object 
		/// properties, and extension data files.
		/// </remarks>
		public static TypePropertiesArray TypePropertiesInfo 
		{ 
			get{ return ResourceFile.m_TypeProperties;} 
		}
        
		/// <summary>
		/// Returns the schema definition for this instance
		/// </summary>
		/// <remarks>
		/// The schema defines the object's data properties, owned object 
		/// properties, and extension data files.
		/// </remarks>
		protected override TypePropertiesArray TypeProperties
		{ 
			get{ return m_TypeProperties;} 
		}
        
		/// <summary>
		/// Xml schema type prefix.  Identifies the type when serializing to Xml.
		/// </summary>
		/// <remarks>
		/// The class id is combined with an integer value (unique within scope of
		/// the containing model) to form a string that uniquely identifies this
		/// object.
		/// </remarks>
		protected override string ClassID
		{
            get{ return ResourceFile.IdPrefix; }
        }
        
		/// <summary>
		/// A flag that indicates whether this resource is part of an application's
		/// default resource files.  The default resource files are the mesh 
		/// components that are transferred to Arena when a new object is inserted
		/// into a model from the library.  Only files with this flag set to true 
		/// should be inserted into models from the library.
		/// </summary>
        [DataProperty(3)]
        public System.Boolean IsApplicationResource
        {
			get{ return (System.Boolean)this.Properties[3];}
			set{ SetProperty(3, value); }
        }
        
		/// <summary>
		/// The name of the resource for display in model presenter and design studio
		/// </summary>
        [DataProperty(4)]
        [Uniqueness(Scope.Model)]
        public override System.String Name
        {
			get{ return (System.String)this.Properties[4];}
			set{ SetProperty(4, value); }
        }

		/// <summary>
		/// Number of frames in the resource file.  Currently used only by sprites to
		/// track the number of individual images in the sprite file (0 for other resource 
		/// file types).
		/// </summary>
        [DataProperty(5)]
        public System.Int32 NumberOfFrames
        {
			get{ return (System.Int32)this.Properties[5];}
			set{ SetProperty(5, value); }
        }
        
		/// <summary>
		/// The number of polygons (vertices) in a resource file that can be used for 
		/// performance tracking (0 for other resource file types).
		/// </summary>
		/// <remarks>
		/// Currently used only by mesh files.
		/// </remarks>
        [DefaultValue(-1)]
        [DataProperty(6)]
        public System.Int32 PolygonCount
        {
			get{ return (System.Int32)this.Properties[6];}
			set{ SetProperty(6, value); }
        }
        
		/// <summary>
		/// Returns the type of resource file represented by this instance
		/// </summary>
        [EnumProperty(7)]
        public ResourceType Type
        {
			get{ return (ResourceType)this.Properties[7];}
			set{ SetProperty(7, value); }
        }
        
		/// <summary>
		/// Specifies the unit of measure in the file data.
		/// </summary>
		/// <remarks>
		/// Extensive testing of Arena indicates that, given that the multiplier for each 
		/// resource file type is set correctly and that the resource files are authored 
		/// at the correct size, most files will result in the same scale in Arena 
		/// regardless of the combination of settings selected below.  If the files are 
		/// created at a demonstratably wrong size, for example 1000x too large, it can be 
		/// corrected by setting this value to the next higher unit in the list below.  In 
		/// that example, set the file to 'millimeters' (assuming it was created in meters).
		/// </remarks>
		[EnumProperty(8)]
        public UnitType Units
        {
			get{ return (UnitType)this.Properties[8];}
			set{ SetProperty(8, value); }
        }

        #region Embedded File Section Data Members

        /// <summary>
        /// Returns the key for the embedded file section
        /// </summary>
        protected string GetEmbeddedSectionID()
        {
            // The key embeds the object ID, so each resource file maps to exactly one embedded
            // section, and two files never share data as long as their IDs differ.
            return string.Format("ResourceFile[{0}].ResourceStream", base.ID);
        }

        /// <summary>
        /// This stream contains the file data associated with this resource file.  The file data is 
        /// embedded into model xml documents as a special data section.
        /// </summary>
        public System.IO.Stream ResourceStream
        {
            get
            {
                // Return the stream
                StreamSection s = this.RootSerializer.Sections[GetEmbeddedSectionID()];
                // Returns null rather than an empty stream when no data has been stored yet for
                // this ID, so callers must check for null before reading.
                return s == null ? null : s.Stream;
            }
            set
            {
                // Create a stream section to hold the resource data
                this.RootSerializer.Sections.AddOrUpdate(GetEmbeddedSectionID(), value);
            }
        }

        /// <summary>
        /// Removes embedded data used by the resource file.
        /// </summary>
        /// <param name="deleteTarget">The object being removed</param>
        /// <remarks>
        /// This business method is overriden to define cleanup code that should be performed when a 
        /// object is removed from a model.
        /// </remarks>
        protected override void RemoveObjectResources(DataObject deleteTarget)
        {
            // Call the base class function
            base.RemoveObjectResources(deleteTarget);

            // Remove the embedded section data used to store the resource
            this.RootSerializer.Sections.Remove(GetEmbeddedSectionID());
        }

        #endregion Embedded File Section Data Members

        /// <summary>
        /// Dependencies on other files or resources
        /// </summary>
        [ObjectProperty(9)]
        public ResourceFileDependencies Dependencies
        {
			get{ return (ResourceFileDependencies)this.Properties[9];}
        }

		#endregion

		/// <summary>
		/// Checks for uniqueness of the validationValue specified for the target 
		/// object being validated in context of this instance.
		/// </summary>
		/// <param name="target">The target object being validated</param>
		/// <param name="val">Value to check for uniqueness</param>
		/// <returns>
		/// True if value is unique, false otherwise.
		/// </returns>
        public Boolean IsResourceFileNameUnique(ResourceFile target, String val)
        {
            // Checks Name values across the owned objects held in property slot 9 of the
            // ResourceFile schema.
            return base.IsOwnedObjectPropertyUnique(target, TypePropertiesInfo, 9, "Name", val);
        }
        
		#region Dependencies

		/// <summary>
		/// Surrogate implementation of dependency checking heuristic for ResourceFile type
		/// </summary>
		protected override string[] CheckForReferences(bool returnOnFirst)
		{
            // Get previously discovered dependencies
            ArrayList dependencies = new ArrayList( base.CheckForReferences(returnOnFirst));

            // This base call checks only for single, cross-reference relationships.  (Another 
            // type of reference exists in a many-to-one arrangement, for example when 
            // a route object cross-references a bitmap to define a polyline 'pattern')
            if (dependencies.Count > 0)
            {
                // With returnOnFirst set, one reference found by the base check is enough, so none
                // of the scans below need to run.
                if (returnOnFirst == true)
                    return (string[])dependencies.ToArray(typeof(string));
            }

            // Resources used to store meshes are referenced cross-tree.  We can observe datastore 
            // indirectly here by examining the contents of the model's global object hashtable
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("20"))
            {
                Mesh mesh = (Mesh)entry.Value;

                // Compares by reference, so only this exact instance counts, and two files holding
                // the same data are treated as different.
                if (mesh.ResourceFile != null && mesh.ResourceFile == this)
                {
                    // Check only for the first occurrence of a reference
                    dependencies.Add(mesh.ID);

                    // In list mode every matching mesh ID is collected, and the scan then moves on
                    // to the next type.
                    if (returnOnFirst == true)
                        return (string[])dependencies.ToArray(typeof(string));
                }
            }

            // Resource files are referenced by routes as the route 'pattern' to be followed.
            // We can observe datastore indirectly here by examining the contents of the model's 
            // global object hashtable
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("12"))
            {
                Route target = (Route)entry.Value;

                // Line patterns on routes, connectors, segments and network links are all checked
                // the same way, so a new pattern-bearing type needs its own loop here and in
                // RemoveObjectHierarchy.
                if (target.LinePatternBitmap != null && target.LinePatternBitmap == this)
                {
                    // Check only for the first occurrence of a reference
                    dependencies.Add(target.ID);

                    if (returnOnFirst == true)
                        return (string[])dependencies.ToArray(typeof(string));
                }
            }

            // Resource files are referenced by connectors as the connector 'pattern' to be
            // followed. We can observe datastore indirectly here by examining the contents 
            // of the model's global object hashtable
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("4E"))
            {
                Connector target = (Connector)entry.Value;

                if (target.LinePatternBitmap != null && target.LinePatternBitmap == this)
                {
                    // Check only for the first occurrence of a reference
                    dependencies.Add(target.ID);

                    if (returnOnFirst == true)
                        return (string[])dependencies.ToArray(typeof(string));
                }
            }

            // Resource files are referenced by Line segments as the connector 'pattern' to be
            // followed. We can observe datastore indirectly here by examining the contents 
            // of the model's global object hashtable.
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("38"))
            {
                Segment target = (Segment)entry.Value;

                if (target.LinePatternBitmap != null && target.LinePatternBitmap == this)
                {
                    // Check only for the first occurrence of a reference
                    dependencies.Add(target.ID);

                    if (returnOnFirst == true)
                        return (string[])dependencies.ToArray(typeof(string));
                }
            }

            // Resource files are referenced by network links as the line 'pattern' to be
            // followed. We can observe datastore indirectly here by examining the contents 
            // of the model's global object hashtable.
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("2D"))
            {
                NetworkLink target = (NetworkLink)entry.Value;

                if (target.LinePatternBitmap != null && target.LinePatternBitmap == this)
                {
                    // Check only for the first occurrence of a reference
                    dependencies.Add(target.ID);

                    if (returnOnFirst == true)
                        return (string[])dependencies.ToArray(typeof(string));
                }
            }

            // Backgrounds can be images files (Tiff) so need to check them                        
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("3B"))
            {
               // Bitmap here is the design type in this namespace, and its ResourceFile property
               // links a background image to this file.
               Bitmap bitmap = (Bitmap)entry.Value;

                if (bitmap.ResourceFile != null && bitmap.ResourceFile == this)
                {
                    // Check only for the first occurrence of a reference
                    dependencies.Add(bitmap.ID);

                    if (returnOnFirst == true)
                        return (string[])dependencies.ToArray(typeof(string));
                }
            }
                       
            // Resource files are referenced by scenes through the backtexture here by examining the contents 
            // of the model's global object hashtable
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("43"))
            {
                Scene scene= (Scene)entry.Value;

                // Scene back textures are found here as references and are cleared on removal, as
                // with the line patterns.
                if (scene.BackTexture != null && scene.BackTexture == this)
                {
                    // Check only for the first occurrence of a reference
                    dependencies.Add(scene.ID);

                    if (returnOnFirst == true)
                        return (string[])dependencies.ToArray(typeof(string));
                }
            }

            // All done            
            return (string[])dependencies.ToArray(typeof(string));
        }
        
		/// <summary>
		/// Surrogate implementation of remove surgery heuristics for ResourceFile type
		/// </summary>
		protected override void CheckRemoveCardinalityRestrictions(DataObject deleteTarget)
		{
            // Call base class implementation
            base.CheckRemoveCardinalityRestrictions(deleteTarget);

            // "Mesh" relationships are allowed to persist as long as the mesh being removed 
            // is a candidate for removal due to the current pending removal.
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("20"))
            {
                Mesh mesh = (Mesh)entry.Value;

                // Only meshes and bitmaps are checked here; the pattern and back-texture
                // references are cleared instead in RemoveObjectHierarchy.
                if (mesh.ResourceFile != null && mesh.ResourceFile == this && mesh != deleteTarget)
                {
                    // Found a reference to the mesh file
                    bool allowed = false;
                    IAssociation owner = mesh.Owner;

                    // Walks up the owner chain toward the model root, so a reference is allowed
                    // only when the object holding it sits somewhere under the object being
                    // deleted.
                    while (owner != this.ObjectRoot)
                    {
                        if (owner == deleteTarget)
                        {
                            allowed = true;
                            break;
                        }
                        // If the chain reached the root without passing deleteTarget, allowed
                        // stays false and the removal is refused.
                        owner = owner.Owner;
                    }

                    // Disallow if mesh is not a candidate for delete
                    if (!allowed)
                        throw new Exception("Operation disallowed due to cardinality restrictions.");
                }
            }

            // "Bitmap" relationships are allowed to persist as long as the bitmap being removed 
            // is a candidate for removal due to the current pending removal.
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("3B"))
            {
                Bitmap bitmap = (Bitmap)entry.Value;

                // Follows the same ownership rule as the mesh check above.
                if (bitmap.ResourceFile != null && bitmap.ResourceFile == this && bitmap != deleteTarget)
                {
                    // Found a reference to the bitmap file
                    bool allowed = false;
                    IAssociation owner = bitmap.Owner;

                    while (owner != this.ObjectRoot)
                    {
                        if (owner == deleteTarget)
                        {
                            allowed = true;
                            break;
                        }
                        owner = owner.Owner;
                    }

                    // Disallow if bitmap is not a candidate for delete
                    if (!allowed)
                        throw new Exception("Operation disallowed due to cardinality restrictions.");
                }
            }
        }

		/// <summary>
		/// Surrogate implementation of remove surgery heuristics for ResourceFile type
		/// </summary>
        protected override void RemoveObjectHierarchy(DataObject deleteTarget)
        {
            // Call base class implementation
            base.RemoveObjectHierarchy(deleteTarget);

            // You can always remove the resource file used as the 'pattern' for a route
			foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("12"))
			{
                Route route = (Route)entry.Value;

                // Patterns and back textures are optional, so they are set to null rather than
                // blocking the delete, and the referencing objects stay in the model.
                if (route.LinePatternBitmap != null && route.LinePatternBitmap == this)
                    route.LinePatternBitmap = null;
            }

            // You can always remove the resource file used as the 'pattern' for a connector
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("4E"))
            {
                Connector conn = (Connector)entry.Value;
                
                if (conn.LinePatternBitmap != null && conn.LinePatternBitmap == this)
                    conn.LinePatternBitmap = null;
            }

            // You can always remove the resource file used as the 'pattern' for a Line segment
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("38"))
            {
                Segment seg = (Segment)entry.Value;

                if (seg.LinePatternBitmap != null && seg.LinePatternBitmap == this)
                    seg.LinePatternBitmap = null;
            }

            // You can always remove the resource file used as the 'pattern' for a network link
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("2D"))
            {
                NetworkLink netlink = (NetworkLink)entry.Value;

                if (netlink.LinePatternBitmap != null && netlink.LinePatternBitmap == this)
                    netlink.LinePatternBitmap = null;
            }

            // You can always remove the resource file used as the 'backtexture' for a Scene
            foreach (DictionaryEntry entry in this.RootSerializer.GOL.GetDataObjectHashtable("43"))
            {
                Scene scene = (Scene)entry.Value;

                if (scene.BackTexture != null && scene.BackTexture == this)
                    scene.BackTexture = null;
            }
        }

        #endregion Dependencies
    }
}
