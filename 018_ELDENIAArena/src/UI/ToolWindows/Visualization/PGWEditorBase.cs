/*
 * Wraps a scene node as a property-grid object whose Name, Position, Rotation, Scale and Locked
 * edits go through an undoable action history. Each setter captures the old value and a root path
 * from GetRootPath. It then hands History.DoAction a do delegate and an undo delegate; both look
 * up the live editor through GetContextByRootPath, write the scene node and raise
 * OnPropertyChanged. That override refreshes the grid and publishes a DataAccess_ObjectModified
 * state naming the changed property. History and context lookup both come from the action-history
 * context passed to the constructor, which the class re-exposes as its own IActionHistoryContext.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.TypeConverters;
using ELDENIA.Arena.UI.TypeEditors;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWEditorBase")]
    public class PGWEditorBase : PGWBase, IActionHistoryContext
    {
        #region Constants and Fields

        public const string PROPERTY_NAME = "Name";
        public const string PROPERTY_POSITION = "Position";
        public const string PROPERTY_ROTATION = "Rotation";
        public const string PROPERTY_SCALE = "Scale";
        public const string PROPERTY_SIZE = "Size";
        public const string PROPERTY_LOCKED = "Locked";

        /// <summary>
        /// Context given at construction; IsHistoryEnabled, History and GetContextByRootPath all
        /// delegate to it, so every undoable setter depends on it being set.
        /// </summary>
        protected IActionHistoryContext m_historyContext;

        /// <summary>
        /// Read only by the Position setter: when true, the value is stored exactly as given, with
        /// no owner offset subtracted and no division by the display rate. The getter still applies
        /// the rate.
        /// </summary>
        public bool IgnoreDisplayUnitConversionRate;

        #endregion

        #region Constructors and Destructors

        public PGWEditorBase(IActionHistoryContext dataContext, bool readOnly) :
            base(dataContext, readOnly)
        {
            // A null context is rejected here, after the base constructor has already run.
            if (dataContext == null)
                throw new NullReferenceException();
            m_historyContext = dataContext;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// The base reports no mesh size; subclasses may override to supply one.
        /// </summary>
        protected virtual MeshSizeInfo GetMeshSizeInfo()
        {
            return null;
        }

        /// <summary>
        /// The base ignores index and returns the name unchanged, so a rename here never alters the
        /// requested text.
        /// </summary>
        protected virtual string GetUniqueName(string baseName, int index)
        {
            return baseName;
        }

        /// <summary>
        /// Convenience form that starts the uniqueness search at index 0.
        /// </summary>
        protected string GetUniqueName(string baseName)
        {
            return GetUniqueName(baseName, 0);
        }

        /// <summary>
        /// Moves the node without recording history. updateVRL false sets IgnoreVrlUpdate while the
        /// position is written and the change is announced.
        /// </summary>
        public void SetSceneNodePosition(Vector position, bool updateVRL)
        {
            ((BCSceneObjectBase)m_BCBaseObject).IgnoreVrlUpdate = !updateVRL;
            SceneNodeData.Position = position.Clone(); // must set a clone; otherwise, the VRL will not be updated
            // The notification runs while the flag still holds !updateVRL. Afterwards the flag is
            // set back to false, not to whatever it held before the call.
            OnPropertyChanged(new PropertyChangedArgs(PGWEditorBase.PROPERTY_POSITION));
            ((BCSceneObjectBase)m_BCBaseObject).IgnoreVrlUpdate = false;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Hidden from the grid and always null for this editor.
        /// </summary>
        [Browsable(false)]
        public override BCBase DataObject { get { return null; } }

        protected override void OnPropertyChanged(PropertyChangedArgs args)
        {
            // Refreshes the grid first, then publishes the change so other listeners see the
            // property name and the modification type from args.
            OnRefreshContent();

            DataAccess_ObjectModified state = new DataAccess_ObjectModified(m_BCBaseObject, args.ModificationType);
            state.ChangedProperty = args.PropertyName;

            CStateServiceProvider.Instance.SetState(state);
        }

        /// <summary>
        /// Left empty: descriptor-based change notifications from the base produce no refresh and
        /// no state here; changes are reported through the PropertyChangedArgs overload.
        /// </summary>
        protected override void OnPropertyChanged(PropertyDescriptor propertyDescriptor, PropertyDescriptor parentPropertyDescriptor)
        {
        }

        /// <summary>
        /// An 'as' cast, so this is null when the underlying data is not a SceneNode, and the
        /// property getters that dereference it would then throw.
        /// </summary>
        protected SceneNode SceneNodeData { get { return m_BCBaseObject.UnderlyingData as SceneNode; } }

        [Category("Basic")]
        public virtual string Name
        {
            get { return SceneNodeData.Name; }
            set
            {
                // Null, empty or whitespace names are ignored silently, with no history entry.
                if (string.IsNullOrWhiteSpace(value))
                    return;
                var oldVal = Name;
                // Resolved once, before the action, so redo reapplies the same name.
                var newName = GetUniqueName(value);

                // The path is captured now. The delegates resolve the editor from it each time
                // they run instead of holding this instance, and return false when the path no
                // longer resolves.
                var path = GetRootPath();
                History.DoAction(s =>
                                     {
                                         var context = (PGWEditorBase) GetContextByRootPath(path);
                                         if (context != null)
                                         {
                                             var leadData = context.SceneNodeData;
                                             leadData.Name = newName;
                                             context.OnPropertyChanged(new PropertyChangedArgs(PGWEditorBase.PROPERTY_NAME));
                                             OnNameChanged();
                                             return true;
                                         }
                                         return false;
                                     }, s =>
                                            {
                                                var context = (PGWEditorBase) GetContextByRootPath(path);
                                                if (context != null)
                                                {
                                                    var leadData = context.SceneNodeData;
                                                    leadData.Name = oldVal;
                                                    context.OnPropertyChanged(new PropertyChangedArgs(PGWEditorBase.PROPERTY_NAME));
                                                    OnNameChanged();
                                                    return true;
                                                }
                                                return false;
                                            });
            }
        }

        [Category("Layout")]
        public virtual Vector Position
        {
            get
            {
                // The owner offset is added only when the owner is a Resource, and the sum is then
                // scaled. Example: node (1,0,0), owner (2,0,0), rate 10 gives (30,0,0).
                if (SceneNodeData.Owner is Resource)
                    return GraphicResourceProvider.DisplayUnitConversionRate * (SceneNodeData.Position + ((Resource)SceneNodeData.Owner).Position);

                return GraphicResourceProvider.DisplayUnitConversionRate * SceneNodeData.Position;
            }
            set
            {
                // The raw stored position, not the scaled display value, so undo writes it back
                // without any conversion.
                var oldVal = SceneNodeData.Position;

                var path = GetRootPath();
                // The do delegate converts the display-space value into node-local storage; the
                // undo delegate only restores the saved raw value.
                History.DoAction(s =>
                                     {
                                         var context = (PGWEditorBase)GetContextByRootPath(path);
                                         if (context != null)
                                         {
                                             var leadData = context.SceneNodeData;
                                             // This reverses the getter. The owner's position, scaled
                                             // by the rate, is subtracted, then the result is divided
                                             // by the rate: (30,0,0) minus owner (2,0,0) * 10 gives
                                             // (10,0,0), and dividing by 10 gives (1,0,0). The owner
                                             // offset is only subtracted when the conversion rate applies.
                                             if (!IgnoreDisplayUnitConversionRate && leadData.Owner is Resource)
                                                 leadData.Position = value - GraphicResourceProvider.DisplayUnitConversionRate * ((Resource)leadData.Owner).Position;
                                             else
                                                 leadData.Position = value;
                                             leadData.Position = IgnoreDisplayUnitConversionRate ? leadData.Position : leadData.Position / GraphicResourceProvider.DisplayUnitConversionRate;
                                             context.OnPropertyChanged(new PropertyChangedArgs(PGWEditorBase.PROPERTY_POSITION));
                                             return true;
                                         }
                                         return false;
                                     }, s =>
                                            {
                                                var context = (PGWEditorBase)GetContextByRootPath(path);
                                                if (context != null)
                                                {
                                                    var leadData = context.SceneNodeData;
                                                    leadData.Position = oldVal;
                                                    context.OnPropertyChanged(new PropertyChangedArgs(PGWEditorBase.PROPERTY_POSITION));
                                                    return true;
                                                }
                                                return false;
                                            });
            }
        }

        [Category("Layout")]
        public Vector Rotation
        {
            // Rotation is passed through unchanged, with no unit conversion or owner offset.
            get { return SceneNodeData.Rotation; }
            set
            {
                var oldVal = Rotation;

                var path = GetRootPath();
                History.DoAction(s =>
                                     {
                                         var context = (PGWEditorBase)GetContextByRootPath(path);
                                         if (context != null)
                                         {
                                             var leadData = context.SceneNodeData;
                                             leadData.Rotation = value;
                                             context.OnPropertyChanged(new PropertyChangedArgs(PGWEditorBase.PROPERTY_ROTATION));
                                             return true;
                                         }
                                         return false;
                                     }, s =>
                                            {
                                                var context = (PGWEditorBase)GetContextByRootPath(path);
                                                if (context != null)
                                                {
                                                    var leadData = context.SceneNodeData;
                                                    leadData.Rotation = oldVal;
                                                    context.OnPropertyChanged(new PropertyChangedArgs(PGWEditorBase.PROPERTY_ROTATION));
                                                    return true;
                                                }
                                                return false;
                                            });
            }
        }

        /// <summary>
        /// Hidden from the grid but still undoable when set from code.
        /// </summary>
        [Browsable(false)]
        public virtual double Scale
        {
            get { return SceneNodeData.Scale; }
            set
            {
                var oldVal = Scale;

                var path = GetRootPath();
                History.DoAction(s =>
                                     {
                                         var context = (PGWEditorBase)GetContextByRootPath(path);
                                         if (context != null)
                                         {
                                             var leadData = context.SceneNodeData;
                                             leadData.Scale = value;
                                             context.OnPropertyChanged(new PropertyChangedArgs(PGWEditorBase.PROPERTY_SCALE));
                                             return true;
                                         }
                                         return false;
                                     }, s =>
                                            {
                                                var context = (PGWEditorBase)GetContextByRootPath(path);
                                                if (context != null)
                                                {
                                                    var leadData = context.SceneNodeData;
                                                    leadData.Scale = oldVal;
                                                    context.OnPropertyChanged(new PropertyChangedArgs(PGWEditorBase.PROPERTY_SCALE));
                                                    return true;
                                                }
                                                return false;
                                            });
            }
        }

        [Category("Basic")]
        public virtual bool Locked
        {
            // Mirrors the node's IsLocked flag; set and undone through the history like the other
            // properties.
            get { return SceneNodeData.IsLocked; }
            set
            {
                var oldVal = Locked;

                var path = GetRootPath();
                History.DoAction(s =>
                                     {
                                         var context = (PGWEditorBase)GetContextByRootPath(path);
                                         if (context != null)
                                         {
                                             var leadData = context.SceneNodeData;
                                             leadData.IsLocked = value;
                                             context.OnPropertyChanged(new PropertyChangedArgs(PGWEditorBase.PROPERTY_LOCKED));
                                             return true;
                                         }
                                         return false;
                                     }, s =>
                                            {
                                                var context = (PGWEditorBase)GetContextByRootPath(path);
                                                if (context != null)
                                                {
                                                    var leadData = context.SceneNodeData;
                                                    leadData.IsLocked = oldVal;
                                                    context.OnPropertyChanged(new PropertyChangedArgs(PGWEditorBase.PROPERTY_LOCKED));
                                                    return true;
                                                }
                                                return false;
                                            });
            }
        }

        #endregion

        #region IActionHistoryContext Members

        [Browsable(false)]
        public bool IsHistoryEnabled
        {
            // Reports the wrapped context's state; this class keeps no history of its own.
            get { return m_historyContext.IsHistoryEnabled; }
        }

        [Browsable(false)]
        public ActionHistory History
        {
            get { return m_historyContext.History; }
        }

        /// <summary>
        /// The default path is a single segment holding the node's name. Two nodes with the same
        /// name therefore share a path.
        /// </summary>
        public virtual ActionHistoryPath GetRootPath()
        {
            var node = SceneNodeData;
            if (node != null)
                return new ActionHistoryPath(node.Name);
            // With no scene node there is nothing to build a path from, and this exception is
            // thrown.
            throw new NotImplementedException();
        }

        /// <summary>
        /// Lookup is delegated, so the object returned may be a different editor instance from this
        /// one; callers cast it to the editor type they expect.
        /// </summary>
        public virtual object GetContextByRootPath(ActionHistoryPath path)
        {
            return m_historyContext.GetContextByRootPath(path);
        }

        #endregion

        /// <summary>
        /// Reads the second path segment as an integer. Example: "Station" then "3" gives 3.
        /// </summary>
        public static int ParseCollectionIndexFromPath(ActionHistoryPath path)
        {
            if (path != null && path.Next != null)
            {
                try
                {
                    // A non-numeric or out-of-range segment makes Convert throw; the empty catch
                    // turns that into -1.
                    int result = Convert.ToInt32(path.Next.Path);
                    return result;
                }
                catch { }
            }
            // Returned for a null path, a path with no second segment, or a segment that does not
            // parse.
            return -1;
        }
    }
}
