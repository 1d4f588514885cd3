namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// A queue of the model: entities wait in it in rank order and move up when one leaves.
    /// </summary>
    public class Queue : HoldingArea
    {
        private string _name;

        public Queue(string name)
            : base(null)
        {
            _name = name;
        }

        public string Name
        {
            get { return _name; }
        }

        /// <summary>
        /// Simulated time an entity takes to walk into the queue; 0 (the default) adds no pause.
        /// </summary>
        public double ArrivalTime { get; set; }

        public override bool Shift
        {
            get { return true; }
        }

        public override string ToString()
        {
            return _name;
        }
    }
}
