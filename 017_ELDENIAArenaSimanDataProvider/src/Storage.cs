namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// A storage of the model: entities stay where they were put, so it holds them like a queue that
    /// does not move up.
    /// </summary>
    public class Storage : Queue
    {
        public Storage(string name)
            : base(name)
        {
        }

        public override bool Shift
        {
            get { return false; }
        }
    }
}
