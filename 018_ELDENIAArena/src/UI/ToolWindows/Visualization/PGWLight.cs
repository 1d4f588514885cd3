/*
 * Wraps a scene Light for a property grid and exposes its three colors and its radius as editable,
 * undoable properties. Each setter captures the old value and the light's history path, which
 * GetRootPath builds from the light's index in its owning Scene's Lights. It then hands
 * History.DoAction a do lambda and an undo lambda; both find the wrapper again through
 * GetContextByRootPath and write to its Light. Radius also implements ITrackbarEditorFeedback:
 * while the trackbar moves, values go straight into the light through SetRadius, and only the
 * final value goes through ActionRadius into history. In a scene with automatic lights, the name
 * is read-only and the rotation and lock fields are hidden.
 */
using System;
using System.Drawing;
using ELDENIA.Arena3D.Design;
using System.ComponentModel.Design;
using System.ComponentModel;
using ELDENIA.Arena.UI.Visualization;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
   [ADK.UI.Registration.PropertyWrapperClass("ELDENIA.Arena3D.Design.Light")]
   [ADK.UI.ToolWindows.PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWLight")]
   public class PGWLight : PGWEditorBase, ITrackbarEditorFeedback
   {
      #region Properties

      /// <summary>string constant for the name of the AmbientColor property</summary>
      public const string PROPERTY_AMBIENT_COLOR = "AmbientColor";
      /// <summary>string constant for the name of the DiffuseColor property</summary>
      public const string PROPERTY_DIFFUSE_COLOR = "DiffuseColor";
      /// <summary>string constant for the name of the SpecularColor property</summary>
      public const string PROPERTY_SPECULAR_COLOR = "SpecularColor";
      /// <summary>string constant for the name of the Radius property</summary>
      public const string PROPERTY_RADIUS = "Radius";

      /// <summary>
      /// True when the owning Scene has automatic lights; it is set once in the constructor and
      /// only read there.
      /// </summary>
      private bool m_IsAutomatic;

      #endregion

      #region Constructors

      public PGWLight(Arena.Logic.BCLight bcObj, bool readOnly)
         : base(bcObj, readOnly)
      {
         // Runs after the base constructor; Data.Owner must be a Scene, or the cast throws
         // InvalidCastException.
         m_IsAutomatic = ((Scene)Data.Owner).AutomaticLights != null;
         if (m_IsAutomatic)
         {
            //Read only names for automatic lights
            PropertyDescriptors[PROPERTY_NAME].ReadOnlyFlag = true;
            PropertyDescriptors[PROPERTY_ROTATION].HideFlag = true;
            PropertyDescriptors[PROPERTY_LOCKED].HideFlag = true;
         }
      }

      #endregion

      #region Overrides

      [Browsable(false)]
      public override string HelpTopic
      {
         get { return "Lights.htm"; }
      }

      [Browsable(false)]
      public Light Data
      {
         get
         {
            return (Light)m_BCBaseObject.UnderlyingData;
         }
      }

      /// <summary>
      /// Searches the owning scene's Lights for the entry whose ID equals this light's ID and
      /// builds the path from its index; returns null when no entry matches. Because IDs are
      /// compared rather than references, a different Light instance with the same ID still
      /// matches.
      /// </summary>
      public override ADK.UI.ActionHistoryPath GetRootPath()
      {
         Scene scene = (Scene)Data.Owner;
         Light data;
         string id = Data.ID;
         for (int i = 0; i < scene.Lights.Count; i++)
         {
            data = scene.Lights[i];
            if (id == data.ID)
               return GetRootPath(i);
         }
         return null;
      }

      /// <summary>
      /// Builds the two-step path "Light" followed by the index as text; for the light at index 2
      /// this is "Light" then "2".
      /// </summary>
      public static ADK.UI.ActionHistoryPath GetRootPath(int collectionIndex)
      {
         ADK.UI.ActionHistoryPath path = new ADK.UI.ActionHistoryPath("Light");
         path.SetNext(new ADK.UI.ActionHistoryPath(collectionIndex.ToString()));
         return path;
      }

      /// <summary>
      /// Tries baseName for index 0 and "baseName index" after that, recursing with index + 1 until
      /// Scene.IsLightNameUnique accepts the name. With "Light" and "Light 1" taken, a call with
      /// index 0 returns "Light 2" after two recursions, so each taken name adds one recursion
      /// level.
      /// </summary>
      protected override string GetUniqueName(string baseName, int index)
      {
         string name = index > 0 ? string.Format("{0} {1}", baseName, index) : baseName;
         Scene scene = (Scene)Data.Owner;
         if (!scene.IsLightNameUnique(Data, name))
         {
            index++;
            return GetUniqueName(baseName, index);
         }
         return name;
      }

      #endregion

      #region Light Properties

      /// <summary>
      /// The Light stores this color as a packed ARGB int; the getter expands it with
      /// Color.FromArgb and the setter stores value.ToArgb(), so alpha is kept.
      /// </summary>
      [Category("Colors")]
      public Color AmbientColor
      {
         get { return Color.FromArgb(Data.AmbientColor); }
         set
         {
            // Captured before the action, so the undo lambda restores the color that was current
            // when the edit began.
            int oldVal = Data.AmbientColor;
            // The lambdas look the wrapper up by this path rather than capturing this, so a later
            // undo or redo reaches whatever wrapper GetContextByRootPath returns for the light at
            // that position.
            ADK.UI.ActionHistoryPath path = GetRootPath();
            // The do lambda writes the new color and raises PropertyChanged on the wrapper it
            // finds; both lambdas return false, leaving the light unchanged, when no wrapper is
            // found for the path.
            History.DoAction(s =>
                                {
                                   PGWLight context = (PGWLight)GetContextByRootPath(path);
                                   if (context != null)
                                   {
                                      Light itm = context.Data;
                                      itm.AmbientColor = value.ToArgb();
                                      context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PROPERTY_AMBIENT_COLOR));
                                      return true;
                                   }
                                   return false;
                                },
                                s =>
                                {
                                   PGWLight context = (PGWLight)GetContextByRootPath(path);
                                   if (context != null)
                                   {
                                      Light itm = context.Data;
                                      itm.AmbientColor = oldVal;
                                      context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PROPERTY_AMBIENT_COLOR));
                                      return true;
                                   }
                                   return false;
                                });
         }
      }

      /// <summary>
      /// Uses the same do/undo pattern as AmbientColor, applied to the diffuse color.
      /// </summary>
      [Category("Colors")]
      public Color DiffuseColor
      {
         get { return Color.FromArgb(Data.DiffuseColor); }
         set
         {
            int oldVal = Data.DiffuseColor;
            ADK.UI.ActionHistoryPath path = GetRootPath();
            History.DoAction(s =>
                                {
                                   PGWLight context = (PGWLight)GetContextByRootPath(path);
                                   if (context != null)
                                   {
                                      Light itm = context.Data;
                                      itm.DiffuseColor = value.ToArgb();
                                      context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PROPERTY_DIFFUSE_COLOR));
                                      return true;
                                   }
                                   return false;
                                },
                                s =>
                                {
                                   PGWLight context = (PGWLight)GetContextByRootPath(path);
                                   if (context != null)
                                   {
                                      Light itm = context.Data;
                                      itm.DiffuseColor = oldVal;
                                      context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PROPERTY_DIFFUSE_COLOR));
                                      return true;
                                   }
                                   return false;
                                });
         }
      }

      /// <summary>
      /// Uses the same pattern again for the specular color, with its own property name in the
      /// change notification.
      /// </summary>
      [Category("Colors")]
      public Color SpecularColor
      {
         get { return Color.FromArgb(Data.SpecularColor); }
         set
         {
            int oldVal = Data.SpecularColor;
            ADK.UI.ActionHistoryPath path = GetRootPath();
            History.DoAction(s =>
                                {
                                   PGWLight context = (PGWLight)GetContextByRootPath(path);
                                   if (context != null)
                                   {
                                      Light itm = context.Data;
                                      itm.SpecularColor = value.ToArgb();
                                      context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PROPERTY_SPECULAR_COLOR));
                                      return true;
                                   }
                                   return false;
                                },
                                s =>
                                {
                                   PGWLight context = (PGWLight)GetContextByRootPath(path);
                                   if (context != null)
                                   {
                                      Light itm = context.Data;
                                      itm.SpecularColor = oldVal;
                                      context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PROPERTY_SPECULAR_COLOR));
                                      return true;
                                   }
                                   return false;
                                });
         }
      }

      /// <summary>
      /// The trackbar editor and ActionRadius both bound the radius to the range 0 through 10000.
      /// </summary>
      [Editor(typeof(TrackbarEditor), typeof(System.Drawing.Design.UITypeEditor))]
      [Category("Layout")]
      [TrackbarEditorProperties(0, 10000)]
      public int Radius
      {
         get { return (int)Data.Radius; }
         set
         {
            // The current Radius becomes the undo value, so one direct grid edit makes one history
            // step.
            ActionRadius(value, Radius);
         }
      }
      /// <summary>
      /// Validates first, so an out-of-range value throws ArgumentOutOfRangeException before any
      /// history entry is recorded; for example, 10001 throws while 10000 is accepted. Unlike the
      /// color setters, this method takes oldVal as a parameter. That lets the trackbar pass the
      /// value from before the drag instead of the value SetRadius has already overwritten.
      /// </summary>
      protected void ActionRadius(int value, int oldVal)
      {
         if(value < 0 || value > 10000)
            throw new ArgumentOutOfRangeException(Arena.UI.Visualization.DataProperties.PGWLight.Radius, 
               string.Format("Value must range from {0} to {1}.", 0, 10000));
         ADK.UI.ActionHistoryPath path = GetRootPath();
         History.DoAction(s =>
                             {
                                PGWLight context = (PGWLight)GetContextByRootPath(path);
                                if (context != null)
                                {
                                   Light itm = context.Data;
                                   itm.Radius = value;
                                   context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PROPERTY_RADIUS));
                                   return true;
                                }
                                return false;
                             },
                             s =>
                             {
                                PGWLight context = (PGWLight)GetContextByRootPath(path);
                                if (context != null)
                                {
                                   Light itm = context.Data;
                                   itm.Radius = oldVal;
                                   context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PROPERTY_RADIUS));
                                   return true;
                                }
                                return false;
                             });
      }

      #endregion

      #region ITrackbarEditorFeedback Members

      /// <summary>
      /// Reacts only to the Radius property; other property names, and any change type other than
      /// Change or End, are ignored. value and originalValue are cast to int, so they must arrive
      /// boxed as int.
      /// </summary>
      public void TrackbarEditorValueChanged(ITypeDescriptorContext context, object value, object originalValue, TrackbarEditorFeedbackValueChangeType changeType)
      {
         switch (context.PropertyDescriptor.Name)
         {
            case PROPERTY_RADIUS:
               switch (changeType)
               {
                  // At the end of a drag, records one undoable step from the pre-drag
                  // originalValue to the final value, even though SetRadius has already written
                  // the intermediate values. For a drag from 100 through 150 to 200, undo returns
                  // to 100.
                  case TrackbarEditorFeedbackValueChangeType.End:
                     ActionRadius((int)value, (int)originalValue);
                     break;
                  // Intermediate positions update the light live without adding history entries.
                  case TrackbarEditorFeedbackValueChangeType.Change: 
                     SetRadius((int)value);
                     break;
               }
               break;
         }
         
      }

      /// <summary>
      /// Writes the radius directly, bypassing History and PropertyChanged, then calls
      /// BCLight.SetLight on the business object; the 0 to 10000 check in ActionRadius is not
      /// applied here.
      /// </summary>
      protected void SetRadius(int value)
      {
         Data.Radius = value;
         ((Arena.Logic.BCLight)m_BCBaseObject).SetLight();
      }

      #endregion

   }
}
