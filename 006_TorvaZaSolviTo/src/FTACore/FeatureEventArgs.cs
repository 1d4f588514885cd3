using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// The state we usually save from an async completion event.  For the most
    /// part we only inherit the base implementation.
    /// </summary>
    public class RefreshFeatureListCompletedEventArgs : AsyncCompletedEventArgs
    {
        public RefreshFeatureListCompletedEventArgs(Exception error, bool cancelled, object userState)
            : base(error, cancelled, userState)
        {
        }
    }

    /// <summary>
    /// The state we usually save from an async progress event.  Progress
    /// percentage is not used.
    /// </summary>
    public class FeatureEventArgs : ProgressChangedEventArgs
    {
        /// <summary>
        /// Null until a caller assigns it; the constructor leaves it unset.
        /// </summary>
        private List<FeatureInfo> features;
        public List<FeatureInfo> Features { get { return this.features; } set { this.features = value; } }

        /// <summary>
        /// The progress percentage is passed to the base class but is not used.
        /// </summary>
        public FeatureEventArgs(int progressPercentage, object userState) : base(progressPercentage, userState) {}

    }
}
