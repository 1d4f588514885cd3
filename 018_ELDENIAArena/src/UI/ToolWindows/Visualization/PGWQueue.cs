/*
 * Wraps a scene Queue for a property grid, adding on top of PGWHoldingArea a name with its own
 * converter and a composite maximum-arrival-time entry. The composite is the nested
 * PGWQueueMaximumArrivalTime, created once by the constructor through an overridable factory. Its
 * Duration and Units setters write to the parent's Queue through the parent's History, using the
 * parent's GetRootPath and GetContextByRootPath. History paths are "Queue" followed by the queue's
 * index in Scene.Queues. Unique names come from a shared static routine that numbers the base name
 * until the scene accepts it.
 */
using System.Windows.Forms.Design;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Visualization;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
   [ADK.UI.ToolWindows.PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWQueue")]
   [ADK.UI.Registration.PropertyWrapperClass("ELDENIA.Arena3D.Design.Queue")]
   public class PGWQueue : PGWHoldingArea
   {
      #region Properties

      /// <summary>string constant for the name of the MaxArrivalTime property</summary>
      public const string PROPERTY_MAX_ARRIVAL_TIME = "MaxArrivalTime";
      /// <summary>string constant for the name of the MaxArrivalTimeUnits property</summary>
      public const string PROPERTY_MAX_ARRIVAL_TIMEUNITS = "MaxArrivalTimeUnits";

      /// <summary>
      /// Created once in the constructor and kept for the wrapper's lifetime; MaxArrivalTime
      /// returns its ToStruct() on every read.
      /// </summary>
      private PGWQueueMaximumArrivalTime m_maximumArrivalTime;

      #endregion

      #region Constructors

      public PGWQueue(BCQueue bcObj, bool readOnly)
         : base(bcObj, readOnly)
      {
         // This is a virtual call from the constructor: a derived override runs before the derived
         // constructor body, so it must not rely on fields that body sets.
         m_maximumArrivalTime = CreateMaximumArrivalTime();
      }
      #endregion


      [Browsable(false)]
      public override string HelpTopic
      {
         get { return "Queue.htm"; }
      }

      [Browsable(false)]
      public Queue Data
      {
         get
         {
            return (Queue)m_BCBaseObject.UnderlyingData;
         }

      }

      /// <summary>
      /// Searches Scene.Queues linearly by ID; returns null when this queue is not in its owner's
      /// list.
      /// </summary>
      public override ADK.UI.ActionHistoryPath GetRootPath()
      {
         Scene scene = (Scene)Data.Owner;
         Queue data;
         string id = Data.ID;
         for (int i = 0; i < scene.Queues.Count; i++)
         {
            data = scene.Queues[i];
            if (id == data.ID)
               return GetRootPath(i);
         }
         return null;
      }

      /// <summary>
      /// For the queue at index 0, the path is "Queue" then "0".
      /// </summary>
      public static ADK.UI.ActionHistoryPath GetRootPath(int collectionIndex)
      {
         ADK.UI.ActionHistoryPath path = new ADK.UI.ActionHistoryPath("Queue");
         path.SetNext(new ADK.UI.ActionHistoryPath(collectionIndex.ToString()));
         return path;
      }

      /// <summary>
      /// Passes this wrapper's scene and Queue on to the static numbering routine.
      /// </summary>
      protected override string GetUniqueName(string baseName, int index)
      {
         Scene scene = (Scene)Data.Owner;
         return GetUniqueName(scene, Data, baseName, index);
      }
      /// <summary>
      /// Numbers the base name: index 0 tries baseName itself, index n tries "baseName n", and each
      /// rejected name recurses with index + 1. With "Queue" taken and "Queue 1" free, a call with
      /// index 0 returns "Queue 1".
      /// </summary>
      private static string GetUniqueName(Scene scene, Queue queue, string baseName, int index)
      {
         string name = index > 0 ? string.Format("{0} {1}", baseName, index) : baseName;
         if (!scene.IsQueueNameUnique(queue, name))
         {
            index++;
            return GetUniqueName(scene, queue, baseName, index);
         }
         return name;
      }
      /// <summary>
      /// Applies the same numbering for callers that have no Queue instance; null is passed to
      /// IsQueueNameUnique as the queue.
      /// </summary>
      public static string GetUniqueName(Scene scene, string baseName, int index)
      {
         return GetUniqueName(scene, null, baseName, index);
      }

      /// <summary>
      /// Reads from SceneNodeData and writes through base.Name, so the override only attaches the
      /// Basic category and QueueNamePropertyConverter.
      /// </summary>
      [Category("Basic")]
      [TypeConverter(typeof(QueueNamePropertyConverter))]
      public override string Name
      {
         get { return SceneNodeData.Name; }
         set { base.Name = value; }
      }

      /// <summary>
      /// Shows the nested wrapper as an expandable struct; the empty setter discards assignments,
      /// so edits happen only through Duration and Units.
      /// </summary>
      [TypeConverter(typeof(PropertiesTypeConverter))]
      [Category("Animation")]
      public ADK.UI.ToolWindows.PGWStruct MaxArrivalTime
      {
         get { return m_maximumArrivalTime.ToStruct(); }
         set { }
      }


      /// <summary>
      /// Overridable so a subclass can supply its own nested wrapper; it is called once, from the
      /// constructor.
      /// </summary>
      protected virtual PGWQueueMaximumArrivalTime CreateMaximumArrivalTime()
      {
         return new PGWQueueMaximumArrivalTime(this);
      }

      /// <summary>
      /// Has no business object of its own, since it passes null to base; every read and write goes
      /// through m_parent.Data.
      /// </summary>
      [TypeConverter(typeof(PropertiesTypeConverter))]
      [ADK.UI.ToolWindows.PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWQueueMaximumArrivalTime")]
      public class PGWQueueMaximumArrivalTime : ADK.UI.ToolWindows.PGWBase
      {
         private PGWQueue m_parent;

         public PGWQueueMaximumArrivalTime(PGWQueue parent)
            : base(null)
         {
            m_parent = parent;
         }


         /// <summary>
         /// Shows the duration with up to two decimals followed by the units: 2.5 shows as "2.5",
         /// 3.14159 as "3.14" and 4.0 as "4", each followed by the unit's enum name.
         /// </summary>
         public override string ToString()
         {
            return string.Format("{0:0.##} {1}", Duration, Units);
         }

         public double Duration
         {
            get { return m_parent.Data.MaxArrivalTime; }
            set
            {
               // The old value and the path are read from the parent before the action, so undo
               // restores the duration that was current at the time of the edit.
               double oldVal = m_parent.Data.MaxArrivalTime;
               ADK.UI.ActionHistoryPath path = m_parent.GetRootPath();
               m_parent.History.DoAction(s =>
                                   {
                                      // The wrapper is resolved as a PGWQueue from the parent's
                                      // path, and PropertyChanged is raised on that wrapper with
                                      // PROPERTY_MAX_ARRIVAL_TIME, not on this nested object.
                                      PGWQueue context = (PGWQueue)m_parent.GetContextByRootPath(path);
                                      if (context != null)
                                      {
                                         Queue itm = context.Data;
                                         itm.MaxArrivalTime = value;
                                         context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PGWQueue.PROPERTY_MAX_ARRIVAL_TIME));
                                         return true;
                                      }
                                      // Returns false, changing nothing, when no wrapper is found
                                      // for the path.
                                      return false;
                                   },
                                   s =>
                                   {
                                      PGWQueue context = (PGWQueue)m_parent.GetContextByRootPath(path);
                                      if (context != null)
                                      {
                                         Queue itm = context.Data;
                                         itm.MaxArrivalTime = oldVal;
                                         context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PGWQueue.PROPERTY_MAX_ARRIVAL_TIME));
                                         return true;
                                      }
                                      return false;
                                   });
            }
         }

         public TimeUnits Units
         {
            get { return m_parent.Data.MaxArrivalTimeUnits; }
            set
            {
               // Uses the same do/undo scheme as Duration for the time units, with the change
               // reported as PROPERTY_MAX_ARRIVAL_TIMEUNITS.
               TimeUnits oldVal = m_parent.Data.MaxArrivalTimeUnits;
               ADK.UI.ActionHistoryPath path = m_parent.GetRootPath();
               m_parent.History.DoAction(s =>
                                   {
                                      PGWQueue context = (PGWQueue)m_parent.GetContextByRootPath(path);
                                      if (context != null)
                                      {
                                         Queue itm = context.Data;
                                         itm.MaxArrivalTimeUnits = value;
                                         context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PGWQueue.PROPERTY_MAX_ARRIVAL_TIMEUNITS));
                                         return true;
                                      }
                                      return false;
                                   },
                                   s =>
                                   {
                                      PGWQueue context = (PGWQueue)m_parent.GetContextByRootPath(path);
                                      if (context != null)
                                      {
                                         Queue itm = context.Data;
                                         itm.MaxArrivalTimeUnits = oldVal;
                                         context.OnPropertyChanged(new ADK.UI.BusinessClasses.PropertyChangedArgs(PGWQueue.PROPERTY_MAX_ARRIVAL_TIMEUNITS));
                                         return true;
                                      }
                                      return false;
                                   });
            }
         }
      }
   }
}
