using System;
using System.Collections.Generic;
using System.IO;
using Siman.Core;
using EMX.FlexSim.ComLib;
using System.Windows.Forms;
using VisualObjLib;
using com.fenlevio.armdemo5.controllers;

namespace ELDENIA.Arena.SimanDataProvider {
    public class MoveInfo {
        private double _Duration;
        private int _Direction;
        private double _Velocity;
        public MoveInfo() {
        }

        public double Duration { get { return _Duration; } set { _Duration = value; } }
        public int Direction { get { return _Direction; } set { _Direction = value; } }
        public double Velocity { get { return _Velocity; } set { _Velocity = value; } }

        public MoveInfo Clone() {
            return (MoveInfo)this.MemberwiseClone();
        }
    }

    public class AnimationProperty {
        #region constants
        public const int Undefined = -1;
        public const int Displayable = 0;
        public const int EntityStopped = 1;
        public const int Velocity = 2;
        public const int Path = 3;
        #endregion
        public virtual string GetPropertyName(int property) {
            switch(property)
            {
                case Undefined: return "Undefined";
                case Displayable: return "Displayable";
                case EntityStopped: return "EntityStopped";
                case Velocity: return "Velocity";
                case Path: return "Path";
            }
            return string.Empty;
        }
    }

    public class AnimationPropertyEx : AnimationProperty {
        #region constants
        public const int Value = 256;
        public const int Container = 257;
        public const int EntityType = 258;
        public const int State = 512;
        #endregion
        public override string GetPropertyName(int property) {
            switch(property)
            {
                case Value:return "Value";
                case Container: return "Container";
                case EntityType: return "EntityType";
                case State:return "State";
            }
            return base.GetPropertyName( property);
        }

        public static AnimationPropertyEx I=new AnimationPropertyEx();
    }

    public class ValueEventArgs : EventArgs {
        private readonly object m_oldValue;
        private readonly object m_value;
        public ValueEventArgs(object oldValue,object value){
            m_oldValue=oldValue;
            m_value=value;
        }
        public object OldValue{
            get{return m_oldValue;}
        }
        public object Value{
            get{return m_value;}
        }
    }

    public class ChangeEventArgs : EventArgs {
        private readonly ChangeType m_change;
        public ChangeEventArgs(ChangeType change) {
            m_change = change;
        }
        public ChangeType ChangeType { get { return m_change; } }
    }

    public class ObjectChangeEventArgs : EventArgs {
        private object _anim;
        private ObjectChangeType _type;
        private int _property;
        private object _Val;

        public ObjectChangeEventArgs(object obj, ObjectChangeType type) : 
            this(obj, type, AnimationProperty.Undefined, null) {
        }
        public ObjectChangeEventArgs(object obj, ObjectChangeType type, int property, object Value) {
            _anim = obj;
            _type = type;
            _property = property;
            _Val = Value;
        }
        public object Object { get { return _anim; } }
        public ObjectChangeType ChangeType { get { return _type; } }
        public int Property { get { return _property; } }
        public Object Value { get { return _Val; } }
    }

    public class StateDictionary<T> : Dictionary<int, T> where T : IStateObject {
        #region fields
        public event ObjectChangedEventHandler ObjectChanged;
        #endregion

        #region public overriden methods
        public new void Add(int key, T value) {
            base.Add(key, value);
            value.SetNumber(key);
            this.OnObjectChanged(this, new ObjectChangeEventArgs(value, ObjectChangeType.Added));
        }
        public new bool Remove(int key) {
            T value = this.ContainsKey(key) ? this[key] : default(T);
            bool removed = base.Remove(key);
            if (removed) {
                value.InvokeAnimationObjectChanged(this, new ObjectChangeEventArgs(value, ObjectChangeType.Removed));
                this.OnObjectChanged(this, new ObjectChangeEventArgs(value, ObjectChangeType.Removed));
            }
            return removed;
        }
        #endregion

        #region private methods
        /// <summary>
        /// Raises the ObjectChanged event.
        /// </summary>
        /// <param name="sender">The object that raises the ObjectChanged event.</param>
        /// <param name="args">The objectChangeEventArgs that contains the event data.</param>
        protected virtual void OnObjectChanged(object sender, ObjectChangeEventArgs args) {
            if(this.ObjectChanged!=null) ObjectChanged(sender,args);
        }
        #endregion
    }

    public class SinkHelper<T,U> where U:class{
        int m_cookie;
        System.Runtime.InteropServices.ComTypes.IConnectionPoint m_icp;
        Guid m_interface;
        object m_sinkObj;
        object m_comObj;

        public SinkHelper(object sink, object comObj) {
            m_interface = typeof(T).GUID;
            m_sinkObj = sink;
            m_comObj = comObj;
        }

        void FindConnectionPoint(object myServerClass) {
            System.Runtime.InteropServices.ComTypes.IConnectionPointContainer icpc = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)m_comObj;
            icpc.FindConnectionPoint(ref m_interface, out m_icp);
        }

        public void Subscribe() {
            try {
                FindConnectionPoint(m_comObj);
                m_icp.Advise(m_sinkObj, out m_cookie);
            }catch (Exception ex) {
                Console.WriteLine(ex.Message);
            }
        }
        public void Unsubscribe() {
            try {
                m_icp.Unadvise(m_cookie);
            } catch (Exception ex) {
                Console.WriteLine(ex.Message);
            }
        }
        public U ComObject { get { return m_comObj as U; } }
    }

    public class ArenaProperties:SimulationProperties{
        #region fields
        ArenaObject m_arena;
        IModel m_model;
        VisualizationObject m_visualization;
        double m_TimeUnitsPerFrame;
        double m_SecondsPerFrame;
        double m_HoursPerDay;
        int m_NumberOfReplications;
        EngineTimeUnits m_BaseTimeUnits;
        DateTime m_StartDateTime;
        bool m_UseCurrentStartDateTime;
        bool m_EnableAnimation;
        bool m_realTimeMode;
        double m_visualizationSpeed;
        #endregion

        public ArenaProperties(ArenaObject arena,IModel model, VisualizationObject visualization, bool enableArenaAnimation){
            m_arena=arena;
            m_model = model;
            m_visualization = visualization;
            m_EnableAnimation = enableArenaAnimation;
            Refresh();
        }

        public void Refresh() {
            if (m_model != null) {
                RefreshTimeUnitsPerFrame();
                try {
                    m_SecondsPerFrame = m_model.FrameDelay;
                    m_BaseTimeUnits = (EngineTimeUnits)Enum.Parse(typeof(EngineTimeUnits), m_model.BaseTimeUnits.ToString().Substring(2));
                    m_HoursPerDay = double.Parse(m_model.HoursPerDay, new System.Globalization.CultureInfo("en-US", false));
                    m_StartDateTime = m_model.StartDateTime;
                    m_UseCurrentStartDateTime = m_model.UseCurrentStartDateTime;
                    m_NumberOfReplications = int.Parse(m_model.NumberOfReplications);
                    m_realTimeMode = m_visualization.RealTimeMode;
                    m_visualizationSpeed = m_visualization.VisualizationSpeed;
                } catch { }
            }
        }
 
        public void RefreshTimeUnitsPerFrame() {
            try {
                if (m_model != null) {
                    double oldVal = m_TimeUnitsPerFrame;
                    m_TimeUnitsPerFrame = m_model.RunSpeed;
                    if (m_TimeUnitsPerFrame != oldVal) {
                        OnTimeUnitsPerFrameChanged();
                    }
                }
            } catch { }
        }

        public override double TimeUnitsPerFrame {
            get { return m_TimeUnitsPerFrame; }
            set {
                if (value != m_TimeUnitsPerFrame) {
                    m_TimeUnitsPerFrame = value;
                    if (m_model != null) {
                        m_model.RunSpeed = value;
                    }
                    OnTimeUnitsPerFrameChanged();
                }
            }
        }
        
        public override double SecondsPerFrame { get { return m_SecondsPerFrame; }}
        public override EngineTimeUnits BaseTimeUnits { get { return m_BaseTimeUnits; } }
        public override double HoursPerDay { get { return m_HoursPerDay; } }
        public override DateTime StartDateTime { get { return m_StartDateTime; } }
        public override bool UseCurrentStartDateTime { get { return m_UseCurrentStartDateTime; } }
        public override int NumberOfReplications { get { return m_NumberOfReplications; } }
        public override bool EnableAnimation {
            get { return m_EnableAnimation; }
            set {
                m_EnableAnimation = value;
            }
        }
        public override bool RealTimeMode {
            get { return m_realTimeMode; }
            set {
                m_realTimeMode = value;
                m_visualization.RealTimeMode = value;
            }
        }
        public override double VisualizationSpeed 
        {
            get { return m_visualizationSpeed; }
            set 
            { 
                m_visualizationSpeed = value; 
                m_visualization.VisualizationSpeed=value; 
            }
        }
    }
}
