/*
 * Wraps a scene Resource design object so it can be edited in a property grid, exposing its name,
 * locked state and an optional seize area. The lock and seize-area edits go through
 * History.DoAction as paired do/undo delegates. Before an edit, the code captures the resource's
 * root path, "Resource" then its index in the owning Scene's Resources list. Each delegate later
 * resolves the current wrapper from that path, so undo and redo act on whatever wrapper then
 * stands at that path. Unique names are built by appending a rising number to a base name until
 * the scene accepts it.
 */
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Extenders;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.TypeConverters;
using System.ComponentModel;
using System.Collections.Generic;
using System.ComponentModel.Design;
using ELDENIA.ADK.UI.Actions;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.TypeConverters;
using System.Drawing;
using ELDENIA.Arena.UI.Visualization;
using System;
using ELDENIA.Arena.UI.VisualizationExtenders;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
  /// <summary>
  /// Resource Animated Object
  /// </summary>
  [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWResource")]
  [PropertyWrapperClass("ELDENIA.Arena3D.Design.Resource")]
  public class PGWResource : PGWAnimatedObject
  {
    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="bcObj">Business Class for this Animated Object</param>
    /// <param name="readOnly">is this a read only Animated Object</param>
    public PGWResource(BCResource bcObj, bool readOnly)
      : base(bcObj, readOnly)
    {
    }

    #region ADK Definitions

    /// <summary>
    /// Help topic of this object
    /// </summary>
    [Browsable(false)]
    public override string HelpTopic
    { get { return "Resource.htm"; } }

    /// <summary>
    /// Property Grid Data object
    /// </summary>
    [Browsable(false)]
    public ELDENIA.Arena3D.Design.Resource Data 
    {
      // The cast throws InvalidCastException if the business object's underlying data is not a
      // Resource.
      get { return (ELDENIA.Arena3D.Design.Resource)(m_BCBaseObject.UnderlyingData); }
    }

    /// <summary>
    /// Gets the root path for this object. This Root path can be shared with 
    /// other instances of this context.  To make this context unique, you must 
    /// append additional paths from this root path.
    /// </summary>
    /// <returns>The root ActionHistoryPath for a context instance.</returns>
    public override ActionHistoryPath GetRootPath()
    {
      // Data.Owner is cast to Scene, which throws InvalidCastException if the owner is not one.
      Scene OwnerScene = (Scene)Data.Owner;
      ELDENIA.Arena3D.Design.Resource aResource;
      String DataId = Data.ID;
      // The search matches on ID, and the path records the position where the match is found; for
      // a resource at index 2 the path is "Resource" then "2".
      for (int i = 0; i < OwnerScene.Resources.Count; i++)
      {
        aResource = OwnerScene.Resources[i];
        if (DataId == aResource.ID)
        {
          return GetRootPath(i); 
        }
      }
      
      // Reached when no resource in the owning scene has this ID.
      return null;    	
    }
    
    /// <summary>
    /// Gets the root path for this object. This Root path can be shared with 
    /// other instances of this context.  To make this context unique, you must 
    /// append additional paths from this root path.
    /// </summary>
    /// <returns>The root ActionHistoryPath for a context instance.</returns>
    public static ActionHistoryPath GetRootPath(int collectionIndex)
    {
      // Builds a two-step path: "Resource" followed by the collection index as text, e.g. index 3
      // gives "Resource" → "3".
      ActionHistoryPath root = new ActionHistoryPath("Resource");
      root.SetNext(new ActionHistoryPath(collectionIndex.ToString()));
      return root;
    }
    
    
    /// <summary>
    /// Gets the unique name of a resource
    /// </summary>
    protected override string GetUniqueName(string baseName, int index)
    {
      Scene OwnerScene = (Scene)Data.Owner;
      // Passes this resource's own data, so the uniqueness check is made on behalf of an existing
      // resource rather than a new one.
      return PGWResource.GetUniqueName(OwnerScene, this.Data, baseName, index);
    }

    /// <summary>
    /// Gets the unique name of a resource within the scene
    /// </summary>
    private static string GetUniqueName(Scene scene, ELDENIA.Arena3D.Design.Resource resource, string baseName, int index)
    {
      // Index 0 yields the bare base name; otherwise the index is appended after a space. For base
      // "Belt", a clash on "Belt" tries "Belt 1", then "Belt 2", and so on. There is one recursive
      // call per clash.
      string nameOfResource = index > 0 ? string.Format("{0} {1}", baseName, index) : baseName;
      if (!scene.IsResourceNameUnique(resource, nameOfResource))
      {
        index++;
        return GetUniqueName(scene, resource, baseName, index);
      }

      return nameOfResource;
    }    
    
    /// <summary>
    /// Gets the unique name of a new resource to be added.
    /// </summary>
    public static string GetUniqueName(Scene scene, string baseName, int index)
    {
      // A null resource stands for one that is not yet in the scene; the cast only picks the
      // four-argument private overload.
      return GetUniqueName(scene, (ELDENIA.Arena3D.Design.Resource)null, baseName, index);
    } 

    /// <summary>
    /// Name of animated object
    /// </summary>
    [TypeConverter(typeof(ELDENIA.Arena.UI.Visualization.ResourceNamePropertyConverter))]
    [Category(PROPERTY_CATEGORY_BASIC)]
    public override string Name
    {
      get
      {
        // Reads from SceneNodeData, while the setter hands renaming to the base class.
        return SceneNodeData.Name;
      }
      set
      {
        base.Name = value;
      }
    }

    /// <summary>
    /// Seize Area
    /// </summary>
    [Category(PROPERTY_CATEGORY_BASIC)]
    public bool SeizeArea
    {
      get
      {
        // True only while the resource has a seize area. The setter never changes data directly;
        // it records an undoable add or remove action.
        return !(Data.Seize == null);
      }
      set
      {
        if (value)
        {
          ActionAddSeizeArea();
        }
        else
        {
          ActionRemoveSeizeArea();
        }
      }
    }    
    
    /// <summary>
    /// Action for adding seize area
    /// </summary>
    public bool ActionAddSeizeArea()
    {
      // The path is captured once, before the action runs, so both delegates find the wrapper by
      // path instead of through this instance.
      ActionHistoryPath uniquePath = GetRootPath();
      
      return History.DoAction(
        delegate
        {
          // Do step: a seize area is created only when none exists. It starts with one point and
          // is placed below the resource by SEIZE_AREA_SPACING times the mesh scale; with scale 1
          // its position is (0, -20, 0). It is light grey and takes the resource's lock state. The
          // change event is raised even if the area already existed.
          PGWResource context = (PGWResource)GetContextByRootPath(uniquePath);
          if (context != null)
          {
            ELDENIA.Arena3D.Design.Resource data = context.Data;
          if (data.Seize == null)
            {
              data.SetSeizeSeizeArea();
              data.Seize.Name = SEIZE_NAME;
              data.Seize.Points.Add(0);
              data.Seize.Position.Set(0, -PGWResource.SEIZE_AREA_SPACING * GraphicResourceProvider.ApplicationMeshesScale, 0);
              data.Seize.Color = System.Drawing.Color.FromArgb(0xBC, 0xBC, 0xBC).ToArgb();
              data.Seize.IsLocked = data.IsLocked;                      
              ((BCResource)m_BCBaseObject).AddSeizeToSceneObjectManager(data.Seize, true);
            }                                

            context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_SEIZE_AREA, ModificationType.Edit));
            
            return true;
          }

          return false;
        },
        delegate
        {
          // Undo step: the seize area is taken out of the scene object manager before its data is
          // removed.
          PGWResource context = (PGWResource)GetContextByRootPath(uniquePath);
          if (context != null)
          {
            ELDENIA.Arena3D.Design.Resource data = context.Data;

            if (data.Seize != null)
            {
              ((BCResource)m_BCBaseObject).RemoveSeizeFromSceneObjectManager(data.Seize);
              data.Seize.Remove();
            }                  

            context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_SEIZE_AREA, ModificationType.Edit));
            return true;
          }

          return false;
        });
    }

    /// <summary>
    /// Action for removing seize area
    /// </summary>
    public bool ActionRemoveSeizeArea()
    {
      // Returns false without recording anything when either the business seize object or the
      // seize data is missing.
      BCHoldingArea bcObject = ((BCResource)m_BCBaseObject).GetSeize();
      ELDENIA.Arena3D.Design.SeizeArea data = Data.Seize;
      if (bcObject == null || data == null)
      {
        return false;
      }
      // Everything needed to rebuild the area is copied now, because the delegates run after the
      // data has been removed.
      ELDENIA.Arena3D.Design.Vector oldPosition = data.Position.Clone();
      bool oldLocked = data.IsLocked;
      int oldColor = data.Color;
      object oldPoints = null;
      ELDENIA.Arena3D.Design.Vector oldLinePosition = null;
      ELDENIA.Arena3D.Design.Vector oldLineRotation = null;
      // Which state is kept depends on the area's shape: without a Line, the wrapper's point
      // Snapshot is kept; with a Line, only that line's position and rotation are cloned.
      if (data.Line == null)
      {
        oldPoints = ((PGWSeizeArea)bcObject.PGWObject).Snapshot;
      }
      else
      {
        oldLinePosition = data.Line.Position.Clone();
        oldLineRotation = data.Line.Rotation.Clone();
      }
      ActionHistoryPath uniquePath = GetRootPath();
      return History.DoAction(
        delegate
        {
          // Do step, mirroring the undo of ActionAddSeizeArea.
          PGWResource context = (PGWResource)GetContextByRootPath(uniquePath);
          if (context != null)
          {
            ELDENIA.Arena3D.Design.Resource data2 = context.Data;

            if (data2.Seize != null)
            {
              ((BCResource)m_BCBaseObject).RemoveSeizeFromSceneObjectManager(data2.Seize);
              data2.Seize.Remove();
            }

            context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_SEIZE_AREA, ModificationType.Edit));
            return true;
          }

          return false;
        },

        delegate
        {
          // Undo step: recreates the area with the saved name, position, lock and colour and
          // registers it with the manager. Then, only if that yields a BCHoldingArea, it restores
          // either the snapshot or a single line point before adding it to the scene.
          PGWResource context = (PGWResource)GetContextByRootPath(uniquePath);
          if (context != null)
          {
            ELDENIA.Arena3D.Design.Resource data2 = context.Data;

            if (data2.Seize == null)
            {
              data2.SetSeizeSeizeArea();
              data2.Seize.Name = SEIZE_NAME;
              data2.Seize.Position = oldPosition.Clone();
              data2.Seize.IsLocked = oldLocked;
              data2.Seize.Color = oldColor;
              BCSceneObjectBase seizeArea = ((BCResource)m_BCBaseObject).AddSeizeToSceneObjectManager(data2.Seize, false);
              if (seizeArea is BCHoldingArea)
              {
                if (oldPoints != null)
                {
                  ((PGWSeizeArea)seizeArea.PGWObject).Snapshot = oldPoints;
                }
                else
                {
                  // Here the captured state came from a Line, so oldLinePosition and
                  // oldLineRotation were set.
                  ELDENIA.Arena3D.Design.Point point = data2.Seize.SetLinePoint(0);
                  point.Position = oldLinePosition.Clone();
                  point.Rotation = oldLineRotation.Clone();
                }
                ((BCResource)m_BCBaseObject).AddSeizeToScene((BCHoldingArea)seizeArea);
              }
            }

            context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_SEIZE_AREA, ModificationType.Edit));
            return true;
          }

          return false;
        });
    }
    
    /// <summary>
    /// Locked state of animated object
    /// </summary>
    [Category(PROPERTY_CATEGORY_BASIC)]
    public override bool Locked
    {
      get
      { 
      	return Data.IsLocked;
      }
      set
      {
        // The previous value is read before the action so the undo delegate can restore it; the
        // new value is captured by the closure.
        bool oldVal = this.Locked;
        ActionHistoryPath uniquePath = GetRootPath();
        
        History.DoAction(
          delegate
          {
            PGWResource context = (PGWResource)GetContextByRootPath(uniquePath);
            if (context != null)
            {
              ELDENIA.Arena3D.Design.Resource data = context.Data;
              // The seize area's lock always follows the resource's lock, in both directions.
              data.IsLocked = value;
              if (data.Seize != null)
              {
                data.Seize.IsLocked = value;
              }

              context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_LOCKED, ModificationType.Edit));
              return true;
            }

            return false;
          },
          delegate
          {
            PGWResource context = (PGWResource)GetContextByRootPath(uniquePath);
            if (context != null)
            {
              ELDENIA.Arena3D.Design.Resource data = context.Data;
              data.IsLocked = oldVal;
              if (data.Seize != null)
              {
                data.Seize.IsLocked = oldVal;
              }

              context.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_LOCKED, ModificationType.Edit));
              return true;
            }

            return false;
          });
      }
    }
    #endregion    

    /// <summary>
    /// A constant for the name of the seize area
    /// </summary>
    public const string SEIZE_NAME = "Seize Area";
    /// <summary>
    /// Property for SeizeArea
    /// </summary>
    public const string PROPERTY_SEIZE_AREA = "SeizeArea";

    /// <summary>
    /// Multiplied by GraphicResourceProvider.ApplicationMeshesScale to give the vertical offset of
    /// a new seize area.
    /// </summary>
    public const double SEIZE_AREA_SPACING = 20.0;
  }
}
