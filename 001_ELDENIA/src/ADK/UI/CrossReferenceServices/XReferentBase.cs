using System;
using System.Windows.Forms;

using ComCtrlsNet;
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.ADK.UI.CrossReferenceServices
{
	/// <summary>
	/// Wraps one business object for the cross-reference tool window; derived types decide naming,
	/// columns and navigation. The data object may be null, and then Text and ID take fallbacks.
	/// </summary>
	public abstract class XReferentBase
	{ 
        protected XReferentBase(BCObjectBase scDataObject) 
		{  
			this._scDataObject = scDataObject; 
		}
        /// <summary>
        /// Returns the xref referent for a given data object, uses ReferentServiceAttribute
        /// </summary>
        public static XReferentBase Create(BCObjectBase scDataObject)
        {
            // With no fallback type, the result is null when the object's class carries no
            // CrossRefSourceAttribute.
            return Create(scDataObject, null);
        }
		/// <summary>
		/// Returns the xref referent for a given data object, uses supplied alterSSB if ReferentServiceAttribute
		/// is not available
		/// </summary>
		public static XReferentBase Create(BCObjectBase scDataObject, System.Type alterSSB)
		{
			XReferentBase xRef = null;
			try
			{
				// Inherited attributes count and only the first is used. A null scDataObject
				// throws here and is swallowed, leaving only the fallback.
				CrossRefSourceAttribute[] ra =(CrossRefSourceAttribute[])scDataObject.GetType().GetCustomAttributes(typeof(CrossRefSourceAttribute),true); 
				if (ra.Length > 0)
				{
					System.Type t = ra[0].ReferentServiceType;
					// The referent type needs a constructor taking the data object; any failure is
					// swallowed so the fallback below can still apply.
					xRef = (XReferentBase)ReflectionHelper.CreateInstance(t, new object[]{scDataObject});
				}
			}
			catch // we cannot help it in rogue cases
			{}
			// Construction of the fallback type is not guarded, so its exceptions reach the
			// caller.
			if (xRef == null && alterSSB != null)
				xRef =(XReferentBase)ReflectionHelper.CreateInstance(alterSSB, new object[]{scDataObject});   
			return xRef;
		}

		#region  Referent member implementation

		/**
		 * @property public BCObjectBase SCDataObject
		 * @brief Returns the referent object in SC-Data-object format.
		 * @returns
		 *   Typically, this might be a bot, survey, shape, filter, etc.
		 */
		public virtual BCObjectBase SCDataObject
		{
			get{return _scDataObject;}
		}

		/**
		 * @property public string Text
		 * @brief Returns the handle of the referent as a string.
		 * @returns
		 *   Typically, this might be a bot name, survey name, or something else.
		 *   This is typically displayed in the 'Handle' column of the cross-
		 *   references folders tool window.
		 */
		public virtual string Text
		{
			get
			{
				// Computed once and cached, so a later rename of the data object does not show
				// here.
				if (_text == null)
				{
					if (_scDataObject != null)
						_text = SCDataObject.Name; 
					else
						_text = "<<Undefined name>>";
				}

				return _text;
			}
		} 

		/**
		 * @property public string DisplayName
		 * @brief Returns the Name or type of the Referent as a string.
		 * @returns
		 *   Typically, this might be 'bot', 'element', etc
		 *   This is typically displayed in the 'Name' column of the cross-
		 *   references folders tool window.
		 * @see XReferentType
		 */
		public virtual string DisplayName 
		{
			get{ return "<<undefined>>";}
		}

		/**
		 * @property public string ID 
		 * @brief Returns the Reference's ID as a string
		 * @returns
		 *   Typically, this might be used for the referent referent's ID or numeric
		 *   representation.  Example: item, layer, shape numbers are often
		 *   represented as strings here.
		 */
		public virtual string ID 
		{
			get{ 
				// Referents built without a data object must override ID or reading it throws.
				if (_scDataObject != null)
					return _scDataObject.ID;
				else
					throw new Exception("No ID is available for referent object");
			}
		} 

		/**
		 * @property  public string Tag
		 * @brief get/set string is opaque to XReferenceServices and may contain
		 * any information necessary for navigation.  This might be the element
		 * ID for a question reference, or something else.
		 * @returns opaque navigation information matching the referent
		 */
		public virtual string Tag 
		{
			get{return _tag;}
			set{_tag = value;}
		} 

		public virtual ColumnHeader[] GetColumnHeaders()
		{
			return new ColumnHeader[0];
		}

		public virtual RowValues GetValues()
		{
			return new RowValues();
        }


		public virtual string IconKey 
		{
			get
			{
                if (_iconKey == null)
                {
                    // Cached on first read, like Text.
                    if (_scDataObject is ADK.UI.BusinessClasses.BCExplorerBase)
                    {
                        _iconKey = ((ADK.UI.BusinessClasses.BCExplorerBase)_scDataObject).IconKey;
                    }
                    else
                    {
                        // Without an explorer object the concrete referent class name becomes the
                        // icon key.
                        _iconKey = this.GetType().Name;
                    }
                }
				return _iconKey;
			}
		}

		public virtual XReferentBase TreeParentXReferentObject
		{
			get{ return _treeParentXReferentObj;}
		}

		public virtual bool StartExpanded
		{
			get{return false;}
		}

		public virtual XReferentBase[] GetTreeDescendants()
		{
			return null;
		}

		public virtual XRefTargetBase XRefTarget
		{
            get { return _xRefTarget; }
            set { _xRefTarget = value; }
		}

		public virtual bool DisplayXRefTargetSubtree
		{
			get{return false;}
		}

		public virtual void OpenEditor()
		{
			// Does nothing when there is no data object. Both segments carry the same handle.
			if(_scDataObject != null)
			{	
				NavigationInfo info;
                NavigationSegment[] segs = new NavigationSegment[2];
                segs[0] = new NavigationSegment(null, new NavigationAttribute[] { new NavigationAttribute(NavigationAttributeType.SCHandle, this._scDataObject.ID) });
                segs[1] = new NavigationSegment(null, new NavigationAttribute[] { new NavigationAttribute(NavigationAttributeType.SCHandle, this._scDataObject.ID) });
				info = new NavigationInfo(segs, NavigationFailureRule.AnyPossibleObject, true);
				NavigationServiceProvider.Instance.NavigateObject(info);   
			}
		}

		/**
		 * @property public ContextMenuEx ContextMenu
		 * @brief menu item for the contextmenu related to 'this'
		 * @returns a menu containing a the 'Navigate to' item
		 */
		public virtual ContextMenuEx ContextMenu
		{
			get
			{
				// A new menu is built on every read, its handler bound to this referent.
				ContextMenuEx navigateTo= new ContextMenuEx();

				navigateTo.MenuItems.Add(new MenuItemEx("Navigate", 
					new EventHandler(this.NavigateTo)));

				return navigateTo;
			}
		}

		#endregion

		#region Utility method

		/// <summary>
		/// Menu handler; sender and arguments are ignored.
		/// </summary>
		protected void NavigateTo(object sender, System.EventArgs e)
		{
			OpenEditor();
		}

		#endregion

		#region members

		private BCObjectBase _scDataObject;
        protected XReferentBase _treeParentXReferentObj = null;
        protected XReferentBase[] _TreeDescendantReferentObjs = null;
		private string _tag;
		private XRefTargetBase _xRefTarget;
        protected string _iconKey = null;
		protected string _text = null;
		#endregion
	}
}
