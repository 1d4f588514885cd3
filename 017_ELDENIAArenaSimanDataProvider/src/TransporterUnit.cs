namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// One unit of a transporter: an animation of its own that carries at most one entity (its
    /// Animation), with its state, the block that moves it and its place on a network link.
    /// </summary>
    public class TransporterUnit : Animation, IAnimationContainer
    {
        private Transporter _parent;
        private TransporterState _state = TransporterState.Idle;
        private Animation _animation;

        public TransporterUnit(Transporter parent, int number)
        {
            _parent = parent;
            SetNumber(number);
        }

        public Transporter Parent
        {
            get { return _parent; }
        }

        public TransporterState State
        {
            get { return _state; }
            set
            {
                object oldValue = _state;
                _state = value;
                OnObjectChanged(AnimationObjectChangedArgs.ObjectChangedFlags.StatusChanged, oldValue);
            }
        }

        /// <summary>
        /// The entity the unit carries, or null.
        /// </summary>
        public Animation Animation
        {
            get { return _animation; }
        }

        public SimanBlockType Block { get; set; }

        public int LinkPosition { get; set; }

        #region IAnimationContainer Members

        public void Add(Animation item)
        {
            _animation = item;
        }

        public bool Remove(Animation item)
        {
            if (_animation != item)
                return false;
            _animation = null;
            return true;
        }

        #endregion
    }
}
