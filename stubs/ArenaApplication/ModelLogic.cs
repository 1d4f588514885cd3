// Part of the simulation program's stand-in: the model's logic object, which raises SimanError for errors of a run.
namespace ArenaApplication
{
    public partial class ModelLogic : Arena.ModelLogic
    {
        public event Arena.ModelLogic_SimanErrorEventHandler SimanError;

        /// <summary>Reports an error (msgType 0) or warning (1) of a run to the handlers.</summary>
        internal void Raise(string routineName, int msgType, int msgNum)
        {
            var handler = SimanError;
            if (handler != null) handler(routineName, ref msgType, ref msgNum);
        }
    }
}
