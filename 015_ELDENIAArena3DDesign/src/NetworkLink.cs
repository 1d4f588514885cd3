/*
 * Network link: a Connector whose name must be unique in its parent collection and that Network
 * objects list. Before deletion, CheckForReferences reports every Network whose NetworkLinks
 * contains this link. RemoveObjectHierarchy then strips the link out of those lists after the base
 * removal has run. Its display name is simply Name.
 */
using System;
using System.ComponentModel;
using System.Collections;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
		/// <summary>
		/// .NET representation of the Arena 'Transporter.NetworkLink' Object.
		/// </summary>
		public class NetworkLink : Connector
		{
        /// <summary>
        /// This new const hides Connector's prefix, so ClassID and this class's static type table
        /// use "2D" while Connector keeps its own.
        /// </summary>
        public new const string IdPrefix = "2D";
			
			#region Static Type Information and Accessors
			private static TypePropertiesArray m_TypeProperties;
			
			public new static TypePropertiesArray TypePropertiesInfo
			{
				get {return m_TypeProperties;}
			}
			
			static NetworkLink()
        {
        	m_TypeProperties = GetTypeProperties(typeof(NetworkLink), IdPrefix);
        }
			#endregion
			
			
      protected override TypePropertiesArray TypeProperties
      {
          get {return m_TypeProperties;}
      }
			
			protected override string ClassID
			{
				get { return IdPrefix; }
			}
			#region Objects and Collections
			/*Properties*/
			
			public override string SubClass
        {
            get { return "NetworkLink"; }
        }
			
			#region Public Properties
			
			
			[Uniqueness(Scope.ParentCollection)]
			public override string Name
			{
			    get { return base.Name; }
			    set { base.Name = value; }
			}
			#endregion
			#endregion
			#region Prevent Deletion Methods

        /// <summary>
        /// Check if this object has any object references
        /// </summary>
        /// <param name="returnOnFirst">Specifies whether to return as soon as a single reference is found or continue as to return
        /// a complete list</param>
        /// <returns>An array of Ids of the objects that reference this object.  If no references are found an empty
        /// string[] is returned</returns>
        protected override string[] CheckForReferences(bool returnOnFirst)
        {
            // Starts from the references the base class finds; the network scan below only adds to
            // them.
            ArrayList references = new ArrayList(base.CheckForReferences(returnOnFirst));

            if (references.Count > 0)
            {
                // With returnOnFirst set and a base reference already found, the network scan is
                // skipped. For example, if the base finds one ID, the result is just that ID.
                if (returnOnFirst) return (string[])references.ToArray(typeof(string));
            }

            #region Network Links For Network

            // Every value of the table fetched under "53" is treated as a Network, and its
            // NetworkLinks are searched for this link.
            Hashtable lib = RootSerializer.GOL.GetDataObjectHashtable("53");
            foreach (DictionaryEntry entry in lib)
            {
                Network network = (Network)entry.Value;
                if (network.NetworkLinks != null)
                {
                    if (network.NetworkLinks.Count > 0)
                    {
                        foreach (NetworkLink networkLink in network.NetworkLinks) 
                        {
                            if (this == networkLink)
                            {
                                // The network's ID is added once per matching entry, so when
                                // returnOnFirst is false a link listed twice in one network yields
                                // that ID twice.
                                references.Add(network.ID);
                                if (returnOnFirst) return (string[])references.ToArray(typeof(string));
                            }
                        }
                    }
                }
            }

            #endregion


            return (string[])references.ToArray(typeof(string));
        }
        
        /// <summary>
        /// Adds no rule of its own; the base check is the one the removal comment below relies on.
        /// </summary>
        protected override void CheckRemoveCardinalityRestrictions(DataObject deleteTarget)
        {
            base.CheckRemoveCardinalityRestrictions(deleteTarget);
        }

        protected override void RemoveObjectHierarchy(DataObject deleteTarget)
        {
            // Base removal runs first, then each network's list is cleaned of this link.
            base.RemoveObjectHierarchy(deleteTarget);
            if (RootSerializer != null) //should never be null, but just in case
            {
                #region Network Links For Network

                Hashtable lib = RootSerializer.GOL.GetDataObjectHashtable("53");
                foreach (DictionaryEntry entry in lib)
                {
                    Network network = (Network)entry.Value;
                    if (network.NetworkLinks != null)
                    {
                        if (network.NetworkLinks.Count > 0)
                        {
                            // Walks from the end and stops at the first match, so at most one
                            // entry per network is removed.
                            for (int i = network.NetworkLinks.Count - 1; i >= 0; i--)
                            {
                                NetworkLink networkLink = network.NetworkLinks[i];
                                if (this == networkLink)
                                {
                                    //this reference cardinality needs not be validated because it is checked in CheckRemoveCardinalityRestrictions
                                    network.NetworkLinks.RemoveExisting(networkLink);
                                    break;
                                }
                            }
                        }
                    }
                }
                #endregion
            }
        }

        #endregion
        #region Special Implementations
        /// <summary>
        /// Returns Name rather than Connector's "From, To" text built from the two locations.
        /// </summary>
        public override string GetName()
        {
            return Name;
        }
        #endregion

			
		}
}
