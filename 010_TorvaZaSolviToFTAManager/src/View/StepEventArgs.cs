/*
 * Carries the zero-based index of the clicked step, fixed when built and read-only.
 */
using System;

namespace TorvaZa.SolviTo.FTAManager.View
{
    public class StepEventArgs : EventArgs
    {
        private int stepIndex;

        public StepEventArgs(int stepIndex)
        {
            this.stepIndex = stepIndex;
        }

        public int StepIndex { get { return stepIndex; } }
    }
}
