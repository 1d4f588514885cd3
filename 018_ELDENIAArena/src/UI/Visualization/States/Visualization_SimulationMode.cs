using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;
using ELDENIA.Arena.SimanDataProvider;

namespace ELDENIA.Arena.UI.Visualization.States
{
    /// <summary>
    /// The run mode of the simulation that the scene animates, set when a run starts, pauses or ends.
    /// </summary>
    [StateAttribute]
    public class Visualization_SimulationMode : StateBase
    {
        public RunMode RunMode { get; private set; }
        public Visualization_SimulationMode(RunMode runMode)
        {
            RunMode = runMode;
        }

        public override string ToString()
        {
            return RunMode.ToString();
        }
    }
}
