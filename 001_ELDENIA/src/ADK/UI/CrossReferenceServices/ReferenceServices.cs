using System;
using System.Collections;

using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;
using ELDENIA.DataStore.Engine;
using ELDENIA.ADK.UI.Services;
using System.Reflection;

namespace ELDENIA.ADK.UI.CrossReferenceServices
{
	/// <summary>
	/// Base class for cross references target services.
	/// </summary>
	/// <remarks>The class is bound to an element of the document object tree. For each element of the document object tree (e.g. 1 		project including sub-elements), an XRefTargetService is created  . Sub-services may be implemented similar to the treeview or tree 		control, respectively. 
	/// Implementation should be conducted in such a manner that the XRefTargetService object creates an XReferentService  object per 			Cross-reference to or from this position.</remarks>
	public abstract class XRefTargetBase
	{
		protected string				_iconKey = null;

		/// <summary>Create function</summary>
		/// <param name="scDataObject">BC data object that targets some cross-references</param>
		protected XRefTargetBase(BCObjectBase scDataObject)
		{
			// The data object may be null: the parameterless UndefinedXRefTarget constructor
			// passes null.
			_scDataObject = scDataObject;
			_dasp = CDataAccessServiceProvider.Instance;
		}

		/// <summary>
		/// With no fallback type, this returns null when the data object's class has no
		/// CrossRefTargetAttribute.
		/// </summary>
		public static XRefTargetBase Create(BCObjectBase scDataObject)
		{
			return Create(scDataObject, null);
		}

		/// <summary>
		/// Create function
		/// </summary>
		/// <param name="scDataObject">Business class object having cross references</param>
		/// <param name="alterRSB">type of referent service which should be used,
		/// if scDataSerivce has no specific attributes for referent service class</param>
		public static XRefTargetBase Create(BCObjectBase scDataObject, Type alterRSB)
		{
			XRefTargetBase referenceService = null;

			try
			{
				// The attribute is also looked up on base classes, and only the first one found is
				// used. Any failure in lookup or creation is swallowed, so the code falls through
				// to the fallback type.
				CrossRefTargetAttribute[] ca = (CrossRefTargetAttribute[])scDataObject.GetType().GetCustomAttributes(typeof(CrossRefTargetAttribute), true);
				if (ca.Length > 0)
					// create instance with given RefSrvType
					referenceService = (XRefTargetBase)
						ReflectionHelper.CreateInstance(ca[0].ReferenceServiceType,	new object[]{scDataObject});
			}
			catch (Exception)
			{
			}

			// The fallback is used only when the attribute path produced nothing; exceptions from
			// this creation are not caught. The result is null when neither path yields a service.
			if (referenceService == null && alterRSB != null)
				referenceService = (XRefTargetBase)ReflectionHelper.CreateInstance(alterRSB, new object[]{scDataObject});

			return referenceService;
		}

		#region Properties
		/// <summary>
		/// Normally the XML DOM object is passed to a constructor, because the BC's (ReferentService) are 
		/// otherwise a cause for a huge overhead
		/// </summary>
		public BCObjectBase SCDataObject
		{
			get{ return _scDataObject; }
		}

		private BCObjectBase _scDataObject = null;

		protected CDataAccessServiceProvider 	_dasp = null;

		/// <summary>
		/// If the ReferentService has different icons than the XRefTarget, it is 
		/// necessary to override the ImageIndex member.
		/// </summary>
		public virtual string IconKey
		{
			get
			{ 
				// Order matters: an explorer object's own key wins, then the runtime type name of
				// its data, and "Folder" when there is no data object or no data.
				if(this._scDataObject is BCExplorerBase)
					return ((BCExplorerBase)_scDataObject).IconKey;
				else if(this._scDataObject != null && this._scDataObject.Data != null)
					return this._scDataObject.Data.GetType().Name;
				else
					return "Folder";
			}
		}

		#endregion

		#region Public
		/// <summary>
		/// Returns the LocalReferents of this XRefTarget. This may or may not be all the LocalReferents of the XRefTarget, view filtering may come into play.
		/// </summary>
		public virtual XReferentBase[] GetReferents()
		{
			return GetReferents(typeof(XReferentUndefined));
		}

		/// <summary>
		/// Return the comparer
		/// </summary>
		public virtual IComparer Comparer
		{
			// Throws if there is no data object or its status is invalid. Otherwise it wraps the
			// object's own comparer, or passes null so CrossRefComparer falls back to its default.
			get
			{
				// Is there a BCBase object?
				if( null == this.SCDataObject )
					throw new NullReferenceException( string.Format( "BusinessClass reference from the XRefTarget object '{0}' is null", this.GetType().FullName ) );
				// Is the BCBase object in a valid status?
				if( !this.SCDataObject.IsStatusValid )
					throw new Exception( string.Format( "BusinessClass '{0}' with ID='{1}' referenced from XRefTarget object '{2}' is not valid", this.SCDataObject.GetType().FullName, this.SCDataObject.ID, this.GetType().FullName ) );
				// Is there a comparer in the BCObject?
				IBCComparable iface = this.SCDataObject as IBCComparable;
				if( null != iface )
					return new CrossRefComparer( iface.Comparer );
				// No special comparer, let CrossRefComparer do its default implementation
				return new CrossRefComparer( null );
			}
		}
		
		/// <summary>
		/// Returns the referents of this LocalReferent. This may or may not be all of the Referents of the Referent, view filtering may come into play.
		/// </summary>
		/// <param name="alterSSB"></param>
		/// <returns></returns>
		public virtual XReferentBase[] GetReferents(Type alterSSB)
		{
			// Returns an empty array when there are no IDs. When IDs exist but every one is
			// skipped, filtered out or yields no referent service, it returns a single
			// XReferent_NoCrossReferences placeholder instead.
			ArrayList refList = new ArrayList();

			string[] uuidLST = GetReferentIDs();
			if(uuidLST != null && uuidLST.Length > 0)
			{
				// get the BC objects
				BCObjectBase[] referenceSCs = GetReferentSCs(uuidLST);

				referenceSCs = this.FilterReferents(referenceSCs);

				foreach(BCObjectBase refSC in referenceSCs)
				{
					XReferentBase referenceService = XReferentBase.Create(refSC, alterSSB);
					if(referenceService != null)
					{
						// Each referent keeps a back link to the target that produced it.
						referenceService.XRefTarget = this;
						refList.Add(referenceService);
					}
				}
			
				if(refList.Count == 0)
				{
					// if we have no legal referent service class objects, we return the 
					// XRS that no cross references exists
					refList.Add(new XReferent_NoCrossReferences());
				}
			}
			
			return (XReferentBase[])refList.ToArray(typeof(XReferentBase));
		}

		/// <summary>
		/// GetReferentIDs
		/// </summary>
		/// <returns></returns>
		public virtual string[] GetReferentIDs()
		{
            IMember obj = SCDataObject.Data; 

            // IsUsedBy of the data is the source of referent IDs; null data yields null, which
            // GetReferents treats as no IDs.
            if (obj != null)
                return obj.IsUsedBy;
            else
                return null;
		}

		/// <summary>
		/// GetReferentSCs
		/// </summary>
		/// <param name="ids"></param>
		/// <returns></returns>
		public virtual BCObjectBase[] GetReferentSCs(string[] ids)
		{
			ArrayList referencedSCDataObjectList = new ArrayList();

			if(ids != null)
			{
				foreach(string refId in ids)
				{
					// IDs longer than two characters that end in "_C" are skipped before lookup.
					// For example, "AB_C" is skipped, while "_C" itself is looked up.
					if(refId.Length > 2 && refId.Substring(refId.Length-2) == "_C")
						continue;

					// IDs not found under the document root are dropped silently. The document
					// port must be a DataAccessPort, or the cast throws.
					IMemberMutable memMut = ((DataAccessPort)_dasp.DocumentPort).DocumentRoot.GetObjectByID(refId);
                    if (memMut != null)
					{
						BCObjectBase refSCData = _dasp.CreateBusinessClass(memMut);
						referencedSCDataObjectList.Add(refSCData);
					}
				}
			}
			return (BCObjectBase[])referencedSCDataObjectList.ToArray(typeof(BCObjectBase));
		}

		/// <summary>
		/// Filters some Referents from the list, this function can be overridden.
		/// </summary>
		/// <param name="referentSCs"></param>
		/// <returns></returns>
		public virtual BCObjectBase[] FilterReferents(BCObjectBase[] referentSCs)
		{
			if(referentSCs != null)
			{
				ArrayList list = new ArrayList();
				foreach(BCObjectBase obj in referentSCs)
				{
					// do not show referents of the doc
					if(obj.ID != null && obj.ID.Length > 2 && obj.ID.Substring(obj.ID.Length-2) != "_C")
						list.Add(obj);
				}
				return (BCObjectBase[])list.ToArray(typeof(BCObjectBase));
			}
			// Null comes back only for null input.
			return null;
		}
		#endregion

		#region Special preparations for XRefTree plug-in
		/// <summary>
		/// Special referent for referent tree, containing AXRefTarget's objects
		/// </summary>
		public virtual XReferentBase[] GetTreeDescendants()
		{
			// By default we have no tree descendants, hence the expandability of the element in the tree, covered in XRefTreeNode, is set to false
			// Each object that is not of this type can opt to be expandable in the tree.
			return null;
		}
		#endregion
	}

	/// <summary>
	/// Target item having no cross references but paths to the whole cross reference tree
	/// </summary>
	public class UndefinedXRefTarget : XRefTargetBase
	{
		/// <summary>
		/// The same one-element array is returned on every call, so a caller that changes it
		/// affects later calls.
		/// </summary>
		private XReferentBase[] _noReferents;

		public UndefinedXRefTarget(BCObjectBase scData)	: base(scData)
		{
			_noReferents = new XReferentBase[] {new XReferentReferenceUndefined()};
		}

		/// <summary>
		/// There is no data object here, so IconKey yields "Folder".
		/// </summary>
		public UndefinedXRefTarget() : base(null)
		{
			_noReferents = new XReferentBase[] {new XReferentReferenceUndefined()};
		}

		/// <summary>
		/// Returns the LocalReferents of this XRefTarget. This may or may not be all the LocalReferents of the XRefTarget, view filtering may come into play.
		/// </summary>
		public override XReferentBase[] GetReferents()
		{
			return _noReferents;
		}
	}
}
