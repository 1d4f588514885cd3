/*
 * Wraps an AnimatedObject for a property grid and exposes its name, style class (template),
 * preview state and displayed size. Every edit goes through History.DoAction as a redo/undo pair
 * of closures. Each closure captures an ActionHistoryPath and plain values rather than live
 * objects, resolves the current wrapper through GetContextByRootPath, changes its data and raises
 * a property-changed notification. Template choices and state names come from the library reached
 * through the object's owning Scene and that scene's Visualization owner.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.Utilities;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
	/// <summary>
	/// The base PGW for _sm_AnimatedObject and all of its subclasses (pgw's for the style class
	/// properties)
	/// </summary>
	[PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWAnimatedObject")]
	public abstract class PGWAnimatedObject : PGWEditorBase, ISceneNodeTemplateReferent, IPreviewStatePropertyOwner
	{
		public PGWAnimatedObject(BCSceneObjectBase bcObj, bool readOnly)
			: base(bcObj, readOnly)
		{}

		[Browsable(false)]
		public AnimatedObject Data
		{
			get
			{
				// The `as` cast yields null when the underlying data is not an AnimatedObject, so
				// every member here that dereferences Data would then throw.
				return m_BCBaseObject.UnderlyingData as AnimatedObject;
			}
		}

		/// <summary>
		/// Returns null when there is no preview state or that state has no mesh. Otherwise it
		/// combines the mesh's resource file and scale with this wrapper's Rotation, which Size
		/// then turns into an image size.
		/// </summary>
		protected override MeshSizeInfo GetMeshSizeInfo()
		{
			MeshSizeInfo mi = null;

			ELDENIA.Arena3D.Design.SceneNodeState sns = this.Data.GetPreviewState();

			if (sns != null)
			{
				Mesh m = sns.Mesh;
				
				if (m != null)
				{
					mi = new MeshSizeInfo(m.ResourceFile, m.Scale, this.Rotation);
				}
			}

			return mi;
		}

		/// <summary>
		/// Scans the template's states in order and returns the mesh of the first state whose mesh
		/// Index equals index, or null if none matches; states without a mesh are skipped.
		/// </summary>
		protected static IScalableSceneElement GetStateElementByIndex(SceneNodeTemplate omTemplate, Int32 index)
		{
			foreach (SceneNodeState sn in omTemplate.States)
			{
				if (sn.Mesh != null && sn.Mesh.Index == index)
				{
					return sn.Mesh;
				}
			}

			return null;
		}

		#region Action Methods

		/// <summary>
		/// elementIDs and newScales are parallel arrays, so newScales must be at least as long as
		/// elementIDs. The caller's elementIDs array is modified in place: entries that match no
		/// mesh are overwritten with -1.
		/// </summary>
		public bool ActionRescaleElements(Int32[] elementIDs, Double[] newScales)
        {
            IScalableSceneElement omElm;

            Int32 count = elementIDs.Length;

            // Old scales are read now, before the action runs, so undo can restore them. Slots for
            // unresolved IDs keep 0 but are never used because their ID becomes -1.
            Double[] oldScales = new Double[count];
            for (Int32 i = 0; i < count; i++)
            {
                omElm = GetStateElementByIndex(this.Data.Template, elementIDs[i]);

                if (omElm != null)
                {
                    oldScales[i] = omElm.Scale;
                }
                else
                {
                    // Marking an ID -1 makes both callbacks skip it. For example, IDs {3, 7} where
                    // only 3 has a mesh become {3, -1}, so only element 3 is rescaled and
                    // restored.
                    elementIDs[i] = -1;
                }
            }

            // The callbacks capture this path rather than this instance and look up the wrapper
            // when they run; if the path no longer resolves they return false.
            ActionHistoryPath path = GetRootPath();

            var callbackRedo = new Func<ELDENIA.ADK.UI.ActionState, Boolean>((s) =>
                {
                    int id;

                    PGWAnimatedObject context = (PGWAnimatedObject)GetContextByRootPath(path);

                    if (context != null)
                    {
                        AnimatedObject data = context.Data;

                        for (Int32 i = 0; i < count; i++)
                        {
                            id = elementIDs[i];
                            if (id > -1)
                            {
                                // Elements are looked up again by ID in the current data's
                                // template instead of reusing the element found earlier.
                                omElm = GetStateElementByIndex(data.Template, id);
                                if (omElm != null)
                                {
                                    omElm.Scale = newScales[i];
                                }
                            }
                        }

                        // A single structure notification follows the whole batch rather than one
                        // per element.
                        context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_STYLE_CLASS_STRUCTURE));

                        return true;
                    }
                    else
                    {
                        return false;
                    }
                });

            var callbackUndo = new Func<ELDENIA.ADK.UI.ActionState, Boolean>((s) =>
            {
                PGWAnimatedObject context = (PGWAnimatedObject)GetContextByRootPath(path);

                if (context != null)
                {
                    AnimatedObject data = context.Data;

                    Int32 id;

                    for (Int32 i = 0; i < count; i++)
                    {
                        id = elementIDs[i];
                        if (id > -1)
                        {
                            omElm = GetStateElementByIndex(data.Template, id);
                            if (omElm != null)
                            {
                                omElm.Scale = oldScales[i];
                            }
                        }
                    }

                    context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_STYLE_CLASS_STRUCTURE));

                    return true;
                }
                else
                {
                    return false;
                }
            });

            History.DoAction(callbackRedo, callbackUndo);

			return false;
        }

		#endregion

		#region Properties

		#region Basic

		[Category("Basic")]
		public override string Name
		{
			get
			{
				return SceneNodeData.Name;
			}
			set
			{
				// A null, empty or whitespace-only name is ignored without recording any history
				// entry.
				if (String.IsNullOrWhiteSpace(value))
				{
					return;
				}

				string oldVal = Name;
				// The unique name is resolved once here, so redo always reapplies the same name
				// even if other names change later.
				string newName = GetUniqueName(value);

				ActionHistoryPath path = GetRootPath();

				var callbackRedo = new Func<ActionState, Boolean>((s) =>
				{
					PGWAnimatedObject context = (PGWAnimatedObject)GetContextByRootPath(path);
					if (context != null)
					{
						AnimatedObject data = context.Data;
						data.Name = newName;
						context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_NAME, ModificationType.Rename));
						// Redo and undo both raise the property change and OnNameChanged, so
						// listeners react the same way in either direction.
						context.OnNameChanged();
						return true;
					}
					else
					{
						return false;
					}
				});

				var callbackUndo = new Func<ActionState, Boolean>((s) =>
				{
					PGWAnimatedObject context = (PGWAnimatedObject)GetContextByRootPath(path);
					if (context != null)
					{
						AnimatedObject data = context.Data;
						data.Name = oldVal;
						context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_NAME, ModificationType.Rename));
						context.OnNameChanged();
						return true;
					}
					else
					{
						return false;
					}
				});

				History.DoAction(callbackRedo, callbackUndo);
			}
		}

		#endregion

		#region Style Class

		[Category("Style Class")]
        public Vector Size
        {
            get
            {
                MeshSizeInfo mi = GetMeshSizeInfo();
                if (mi != null)
                {
                    // The provider's image size for the mesh file, scale, rotation and frame is
                    // multiplied by DisplayUnitConversionRate; Vector.Empty is returned when
                    // GetMeshSizeInfo finds no mesh.
                    return GraphicResourceProvider.DisplayUnitConversionRate * GraphicResourceProvider.Instance.GetImageSizeByScale(mi.ResourceFile, mi.Scale, mi.Rotation, mi.AnimationFrame);
                }

                return Vector.Empty;
            }
        }

		[TypeConverter(typeof(TemplatePropertyConverter))]
		[Category("Style Class")]
		public string StyleClass
		{
			get
			{
				// The default template is shown as the literal "<default style>", which the setter
				// and GetTemplatesList rely on as the same sentinel.
				if (!this.Data.Template.IsDefault)
				{
					return this.Data.Template.Name;
				}
				return "<default style>";
			}
			set
			{
                // Unlike Name, an empty or null value throws instead of being ignored.
                if (String.IsNullOrEmpty(value))
                {
                    throw new System.Exception("Property cannot be null");
                }
                SceneNodeTemplate newStyleClass;
                // The create choice makes a template named after the object plus " Style" (for
                // example "Tank" becomes "Tank Style") with the current template's type, then
                // publishes a Create modification. This happens outside the history action, so
                // undo only switches the template back.
                if (string.Compare(value.ToString(), "<create new style class>") == 0)
                {
                    string newTemplateName = this.Data.Name + " Style";

                    VDCSimulationObjectType visType = (VDCSimulationObjectType)BCSceneNodeTemplate.ConvertFromSceneNodeType2SimulationObjectType(this.Data.Template.Type);
                    newStyleClass = BCSceneNodeTemplate.CreateSnTemplate((Scene)this.Data.Owner, visType,
                        newTemplateName, false);

                    newStyleClass.IsDefault = false;
                   
                    DataAccess_ObjectModified dataAccess_ObjectModified = new DataAccess_ObjectModified(new BCSceneNodeTemplate(newStyleClass), ModificationType.Create);
                    CStateServiceProvider.Instance.SetState(dataAccess_ObjectModified);
                }
				else if (string.Compare(value.ToString(), "<default style>") == 0)
				{
					VDCSimulationObjectType templateType = (VDCSimulationObjectType)BCSceneNodeTemplate.ConvertFromSceneNodeType2SimulationObjectType(this.Data.Template.Type);
					newStyleClass = BCSceneNodeTemplate.GetDefaultTemplate((Scene)this.Data.Owner, templateType);
				}
				else
				{
					// Any other value is treated as a template display name and looked up in the
					// library.
					newStyleClass = (SceneNodeTemplate)GetLibraryObject().Templates.Find( item => item.Name == value);
				}
				
				// Only IDs and the old preview index are captured; the callbacks fetch templates
				// from the library by ID each time they run.
				String oldTemplateID = this.Data.Template.ID;
				int oldPreviewIndex = this.Data.PreviewStateIndex;
                String newTemplateID = newStyleClass.ID;

				ActionHistoryPath path = GetRootPath();
				

                var callbackRedo = new Func<ActionState, Boolean>((s) =>
                {
                    PGWAnimatedObject context = (PGWAnimatedObject)GetContextByRootPath(path);
                    if (context != null)
                    {
                        AnimatedObject data = context.Data;

                        ELDENIA.Arena3D.Design.SceneNodeTemplate sn = null;
                        try
                        {
                            // Any exception from the ID lookup is swallowed and treated as not
                            // found, which makes the callback return false.
                            sn = this.GetLibraryObject().Templates[newTemplateID];
                        }
                        catch
                        {
                        }

                        if (sn != null)
                        {
                            data.Template = sn;
                            // Redo resets the preview index to 0 because the new template has its
                            // own state list; undo restores the captured old index.
                            data.PreviewStateIndex = 0;
                            context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_STYLE_CLASS, ModificationType.Modify));
                            return true;
                        }
                    }
                    return false;
                });

                var callbackUndo = new Func<ActionState, Boolean>((s) =>
                    {
                        PGWAnimatedObject context = (PGWAnimatedObject)GetContextByRootPath(path);
                        if (context != null)
                        {
                            AnimatedObject data = context.Data;

                            ELDENIA.Arena3D.Design.SceneNodeTemplate sn = null;
                            try
                            {
                                sn = this.GetLibraryObject().Templates[oldTemplateID];
                            }
                            catch
                            {
                            }

                            if (sn != null)
                            {
                                data.Template = sn;
                                data.PreviewStateIndex = oldPreviewIndex;
                                context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_STYLE_CLASS, ModificationType.Modify));
                                return true;
                            }
                        }
                        return false;
                    });

                
                    History.DoAction(callbackRedo, callbackUndo);
                
            }
		}

		/// <summary>
		/// This private property backs PreviewState and does no range check; each set becomes one
		/// undoable action.
		/// </summary>
		int PreviewStateIndex
		{
			get
			{
				return Data.PreviewStateIndex;
			}
			set
			{
				int oldVal = Data.PreviewStateIndex;

				ActionHistoryPath path = GetRootPath();

				var callbackRedo = new Func<ActionState, Boolean>((s) =>
				{
					PGWAnimatedObject context = (PGWAnimatedObject)GetContextByRootPath(path);

					if (context != null)
					{
						AnimatedObject data = context.Data;

						// The new index is captured in the closure, so redo reapplies the same
						// value.
						data.PreviewStateIndex = value;
						context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_PREVIEW_STATE));

						return true;
					}
					else
					{
						return false;
					}
				});

				var callbackUndo = new Func<ActionState, Boolean>((s) =>
				{
					PGWAnimatedObject context = (PGWAnimatedObject)GetContextByRootPath(path);

					if (context != null)
					{
						AnimatedObject data = context.Data;

						data.PreviewStateIndex = oldVal;
						context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_PREVIEW_STATE));

						return true;
					}
					else
					{
						return false;
					}
				});

				History.DoAction(callbackRedo, callbackUndo);
			}
		}

		[TypeConverter(typeof(PreviewStatePropertyConverter))]
		[Category("Style Class")]
		public string PreviewState
		{
			get
			{
				// Maps the stored index onto the names from GetStateNames and returns an empty
				// string when there are no states or the index is past the end.
				string[] states = GetStateNames();
				int index = this.PreviewStateIndex;
				if (states != null && states.Length > index)
				{
					return states[index];
				}
				return string.Empty;
			}
			set
			{
				string[] states = GetStateNames();
				if (states != null)
				{
					// IndexOf returns -1 for a name that is not in the list, and that -1 is then
					// recorded through the history like any other index.
					this.PreviewStateIndex = states.ToList().IndexOf(value);
				}
			}
		}


		#endregion

		#endregion

		#region Methods

		/// <summary>
		/// Lists the default-style sentinel first, followed by every non-default library template
		/// with the same SceneNodeType as the current template. The create sentinel accepted by the
		/// StyleClass setter is not included here.
		/// </summary>
		public IList GetTemplatesList()
		{
			List<String> templateNames = new List<string>(); 
			templateNames.Add("<default style>");

			ELDENIA.Arena3D.Design.Library lib = this.GetLibraryObject();
			ELDENIA.Arena3D.Design.SceneNodeType simType = Data.Template.Type;

			foreach(SceneNodeTemplate temp in lib.Templates)
			{
				if (!temp.IsDefault && temp.Type == simType)
				{
					templateNames.Add(temp.Name);
				}
			}

			return templateNames;
		}

		/// <summary>
		/// Walks the owner chain Scene → Visualization → Library; the casts throw if either owner
		/// has another type.
		/// </summary>
		private ELDENIA.Arena3D.Design.Library GetLibraryObject()
		{
			Scene scene = (Scene)this.Data.Owner;
			return ((ELDENIA.Arena3D.Design.Visualization)scene.Owner).Library;
		}
		/// <summary>
		/// Returns null when the template has no states. The result keeps the template's state
		/// order, so positions match PreviewStateIndex directly.
		/// </summary>
		public string[] GetStateNames()
		{
			int cnt = Data.Template.States.Count;
			if (cnt > 0)
			{
				string[] names = new string[cnt];
				// For entity-type objects with more than one state, only the localized
				// second-level segment of each full state name is shown; otherwise raw names are
				// used.
				if (m_BCBaseObject is BCEntityType && cnt > 1)
				{
					string stateFullName;
					string stateName;
					string stateLevel2Name;

					for(int i = 0; i < cnt; i++)
					{
						stateFullName = Data.Template.States[i].Name;
						BCSceneNodeState.SegmentedNameFromFullName(stateFullName, out stateName, out stateLevel2Name);
						names[i] = BCSceneNodeState.GetLocalizedL2Name(stateLevel2Name);
					}
				}
				else
				{
					for (int i = 0; i < cnt; i++)
						names[i] = Data.Template.States[i].Name;
				}
				return names;
			}
			return null;
		}

		#endregion
		#region Constants

        /// <summary>
        /// These names identify the notifications raised by the style class, rescale and preview
        /// state actions.
        /// </summary>
        public const string PROPERTY_STYLE_CLASS = "StyleClass";
		public const string PROPERTY_STYLE_CLASS_STRUCTURE = "StyleClassStructure";
		public const string PROPERTY_PREVIEW_STATE = "PreviewState";

		#endregion
	}
}
