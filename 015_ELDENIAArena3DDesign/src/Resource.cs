/*
 * Resource is an animated object whose Name is unique within the subnet and can be generated. It
 * may own one SeizeArea in property slot 11. That area can be created fresh, rendered from a
 * transfer string, pasted, or cloned from XML, and each of these routes writes to slot 11. ToArray
 * lists the base scene elements first, then those of the seize area when one exists.
 */
using System.Collections.Generic;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    public class Resource : AnimatedObject
    {
        public const string IdPrefix = "0C";

        // Static list of supported properties
        private static TypePropertiesArray m_TypeProperties;
        public static TypePropertiesArray TypePropertiesInfo { get { return m_TypeProperties; } }

        static Resource()
        {
            m_TypeProperties = GetTypeProperties(typeof(Resource), IdPrefix);
        }

        protected override TypePropertiesArray TypeProperties { get { return m_TypeProperties; } }

        protected override string ClassID { get { return IdPrefix; } }

        public override string SubClass { get { return "Resource"; } }

        /// <summary>
        /// This override only attaches the uniqueness rule; the value itself is still read and
        /// written through the base class.
        /// </summary>
        [Uniqueness(Scope.SUBNET, GenerateValue = true)]
        public override string Name
        {
            get { return base.Name; }
            set { base.Name = value; }
        }

        #region Seize (Property)

        /// <summary>
        /// Returns null when no seize area is set; otherwise slot 11 is cast to SeizeArea.
        /// </summary>
        [SingleOwnerProperty]
        [AltType(typeof(SeizeArea))]
        [ObjectProperty(11, Validate = false)]
        public SeizeArea Seize { get { return (SeizeArea)Properties[11]; } }

        /// <summary>
        /// Create a new Seize as SeizeArea. Removing the old one if existing.
        /// </summary>
        /// <returns>The new SeizeArea</returns>
        public SeizeArea SetSeizeSeizeArea()
        {
            // The old area is removed first, so the resource never points to two seize areas
            // during the replacement.
            if (Seize != null) RemoveSeize();

            // The new area is built with this resource's owned-object init structure and then
            // stored in slot 11 with SetProperty. It is returned so the caller can configure it.
            SeizeArea newSeizeArea = Serializable.CreateNew(CreateOwnedObjectInitStructure(),
                                                            typeof (SeizeArea)) as SeizeArea;
            this.SetProperty(11, newSeizeArea);
            return newSeizeArea;
        }

        /// <summary>
        /// Create a Seize based on supplied data
        /// </summary>
        /// <returns>The new SeizeArea</returns>
        public SeizeArea RenderSeizeSeizeAreaXferString(string data, RenderType type)
        {
            // Unlike the paste and XML methods, this call passes no slot number. The result is
            // null if the rendered object is not a SeizeArea.
            return StreamableObject.RenderXferString(data, type, this, typeof (SeizeArea)) as SeizeArea;
        }

        /// <summary>
        /// Paste a copied Seize (SeizeArea) into Model's Seize
        /// </summary>
        public void PasteSeize(SeizeArea root, RenderType type)
        {
            // Uses slot 11 on both sides, so the copied area replaces this resource's Seize.
            StreamableObject.PasteRenderedObject(this, 11, root, 11, type);
        }

        /// <summary>
        /// Load cloneing data from XML text
        /// </summary>
        public SeizeArea SetSeizeSeizeAreaFromXmlTemplate(string data)
        {
            return StreamableObject.CreateFromXmlTemplate<SeizeArea>(data, this, 11, false);
        }

        public SeizeArea SetSeizeSeizeAreaFromXmlTemplate(string data, bool keepIds)
        {
            return StreamableObject.CreateFromXmlTemplate<SeizeArea>(data, this, 11, keepIds);
        }


        /// <summary>
        /// Removing the Seize from Model
        /// </summary>
        public void RemoveSeize()
        {
            // Does nothing when no seize area exists, so calling it twice is harmless.
            if (Seize != null) Seize.Remove();
        }
        #endregion




        /// <summary>
        /// With a seize area, the result is the base elements followed by the area's elements;
        /// without one, it is the base array unchanged.
        /// </summary>
        public override ISceneElement[] ToArray()
        {
            if (Seize != null)
            {
                List<ISceneElement> l = new List<ISceneElement>();
                l.AddRange(base.ToArray());
                l.AddRange(Seize.ToArray());
                return l.ToArray();
            }
            else
            {
                return base.ToArray();
            }
        }
    }
}
