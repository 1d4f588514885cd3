using System;
using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Base of the animated objects of a run (entities, resources, transporter units): its number
    /// in the state tables, the containers it is in (last added is the current one), its move info
    /// and path. Every change is reported through ObjectChanged with an AnimationProperty code and
    /// the previous value; a container added or removed is reported first as Added or Removed of
    /// the Container code with that container (what the scene's entities follow).
    /// </summary>
    public abstract class Animation : SmObject, IStateObject
    {
        private int _Number;
        private Path _Path;
        private MoveInfo _MoveInfo = new MoveInfo();
        private bool _EntityStopped;
        private bool _Displayable = true;
        private List<IAnimationContainer> _Containers = new List<IAnimationContainer>();

        public event ObjectChangedEventHandler ObjectChanged;

        public int Number
        {
            get { return _Number; }
        }

        public Path Path
        {
            get { return _Path; }
            set
            {
                Path oldValue = _Path;
                _Path = value;
                OnObjectChanged(AnimationProperty.Path, oldValue);
            }
        }

        public bool EntityStopped
        {
            get { return _EntityStopped; }
            set
            {
                bool oldValue = _EntityStopped;
                _EntityStopped = value;
                OnObjectChanged(AnimationProperty.EntityStopped, oldValue);
            }
        }

        public bool Displayable
        {
            get { return _Displayable; }
            set
            {
                bool oldValue = _Displayable;
                _Displayable = value;
                OnObjectChanged(AnimationProperty.Displayable, oldValue);
            }
        }

        public double Duration
        {
            get { return _MoveInfo.Duration; }
            set { _MoveInfo.Duration = value; }
        }

        public int Direction
        {
            get { return _MoveInfo.Direction; }
            set { _MoveInfo.Direction = value; }
        }

        public double Velocity
        {
            get { return _MoveInfo.Velocity; }
            set
            {
                double oldValue = _MoveInfo.Velocity;
                _MoveInfo.Velocity = value;
                OnObjectChanged(AnimationProperty.Velocity, oldValue);
            }
        }

        #region Move info

        public MoveInfo CloneMoveInfo()
        {
            return _MoveInfo.Clone();
        }

        public void ResetMoveInfo()
        {
            SetMoveInfo(new MoveInfo());
        }

        public void SetMoveInfo(double duration, int direction, double velocity)
        {
            MoveInfo info = new MoveInfo();
            info.Duration = duration;
            info.Direction = direction;
            info.Velocity = velocity;
            SetMoveInfo(info);
        }

        /// <summary>
        /// A null move info (saved by an event that never did its change) resets the move info.
        /// </summary>
        public void SetMoveInfo(MoveInfo info)
        {
            MoveInfo oldValue = _MoveInfo;
            _MoveInfo = (info != null) ? info.Clone() : new MoveInfo();
            OnObjectChanged(AnimationProperty.Velocity, oldValue);
        }

        #endregion Move info

        #region Containers

        public IAnimationContainer LastContainer
        {
            get { return (_Containers.Count > 0) ? _Containers[_Containers.Count - 1] : null; }
        }

        /// <summary>
        /// The most recently added container of the given type, or null.
        /// </summary>
        public T GetContainer<T>() where T : class
        {
            for (int i = _Containers.Count - 1; i >= 0; i--)
            {
                T container = _Containers[i] as T;
                if (container != null)
                    return container;
            }
            return null;
        }

        /// <summary>
        /// Puts this animation into the container, at the 0-based rank of a queue (or holding area)
        /// when rank is 0 or more, else at its end. A null container is ignored.
        /// </summary>
        public void AddContainer(IAnimationContainer container, int rank)
        {
            if (container == null)
                return;

            IAnimationContainer oldValue = LastContainer;
            Queue area = container as Queue;
            if (area != null && rank >= 0)
                area.Insert(rank, this);
            else
                container.Add(this);
            _Containers.Add(container);
            InvokeAnimationObjectChanged(this, new ObjectChangeEventArgs(this, ObjectChangeType.Added, AnimationPropertyEx.Container, container));
            OnObjectChanged(AnimationPropertyEx.Container, oldValue);
        }

        /// <summary>
        /// Takes this animation out of the container; false when it was not in it.
        /// </summary>
        public bool RemoveContainer(IAnimationContainer container)
        {
            if (container == null)
                return false;

            IAnimationContainer oldValue = LastContainer;
            container.Remove(this);
            bool removed = _Containers.Remove(container);
            if (removed)
            {
                InvokeAnimationObjectChanged(this, new ObjectChangeEventArgs(this, ObjectChangeType.Removed, AnimationPropertyEx.Container, container));
                OnObjectChanged(AnimationPropertyEx.Container, oldValue);
            }
            return removed;
        }

        #endregion Containers

        #region Change notification

        protected void OnObjectChanged(int property, object oldValue)
        {
            InvokeAnimationObjectChanged(this, new ObjectChangeEventArgs(this, ObjectChangeType.Property, property, oldValue));
        }

        protected void OnObjectChanged(AnimationObjectChangedArgs.ObjectChangedFlags flag, object oldValue)
        {
            OnObjectChanged((int)flag, oldValue);
        }

        #endregion Change notification

        #region IStateObject Members

        public void SetNumber(int number)
        {
            _Number = number;
        }

        public void InvokeAnimationObjectChanged(object sender, ObjectChangeEventArgs args)
        {
            if (ObjectChanged != null)
                ObjectChanged(sender, args);
        }

        #endregion IStateObject Members
    }
}
