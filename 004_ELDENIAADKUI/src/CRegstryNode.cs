/*
 * Defines the abstract contract for a tree of registry nodes and their attribute lists, with
 * concrete subclasses supplying the storage. A node exposes its name, its parent and a settable
 * value, finds descendants by XPath, and adds, inserts or removes children. An AttributesList
 * reads and writes string attributes by key.
 */
namespace ELDENIA.ADK.UI
{	
	/// <summary>
	/// CRegistryNode represents an XML node and its attributes.
	/// </summary>
	public abstract class CRegistryNode
	{
		#region Abstract Properties
        public abstract string Name { get; }

        public abstract CRegistryNode ParentNode { get; }

        public abstract string Value { get; set; }

        #endregion

        #region Abstract Methods
        public abstract CRegistryNode SelectSingleNode( string XPath );
        
        public abstract System.Collections.Generic.IEnumerable<CRegistryNode> SelectNodes( string XPath );
		
        public abstract string[] GetChildrenListValues( string ChildNodeName );
		
        public abstract AttributesList Attributes { get; }

        public abstract CRegistryNode AddRegistryNode( string name );

        /// <summary>
        /// There are two InsertBefore overloads: one creates a new node from a name, the other
        /// places an existing node. Both put the node ahead of refNode and return a node.
        /// </summary>
        public abstract CRegistryNode InsertBefore( string name, CRegistryNode refNode );

        public abstract CRegistryNode InsertBefore( CRegistryNode newNode, CRegistryNode refNode );

        public abstract CRegistryNode RemoveRegistryNode( string name );

        public abstract void RemoveAllChildren();

        public abstract CRegistryNode RemoveRegistryNode( CRegistryNode oChildNode );
        #endregion
    }

    public abstract class AttributesList
    {
        #region Abstract Methods
        public abstract string this[string key]
        {
            get;
            set;
        }

        public abstract void AddAttribute( string key, string value );

        public abstract void RemoveAttribute( string key );

        public abstract void ClearAttributes();
        #endregion
    }
}
