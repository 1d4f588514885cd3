namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// An ordered place where animations wait that belongs to an object: the parking of a station or
    /// intersection, the seize area of a resource. Parent is the object that owns it. The 3D package
    /// tells it from a queue or storage by its type, so it is the queue's kind, not its base.
    /// </summary>
    public class HoldingArea : Queue
    {
        private object _parent;

        public HoldingArea(object parent)
            : base(null)
        {
            _parent = parent;
            Shift = false;
        }

        public object Parent
        {
            get { return _parent; }
        }
    }
}
