/*
 * Holds a RehostResultCode and an optional error message, both set only by the constructors and
 * then exposed read-only.
 */
namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    public class RehostResult
    {
        private RehostResultCode code;
        private string errorMessage;

        /// <summary>
        /// Leaves errorMessage unset, so ErrorMessage returns null for results built this way.
        /// </summary>
        public RehostResult(RehostResultCode code)
        {
            this.code = code;
        }
        public RehostResult(RehostResultCode code, string errorMessage)
        {
            this.code = code;
            this.errorMessage = errorMessage;
        }

        public RehostResultCode Code { get { return code; } }

        public string ErrorMessage { get { return errorMessage; } }
    }
}
