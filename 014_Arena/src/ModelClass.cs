/*
 * Declares on ModelClass the model properties that the Model interface lists; each is extern, so
 * COM interop supplies the body and forwards each read or write to the model object.
 */
namespace Arena
{
    public partial class ModelClass
    {
        // The model's properties, supplied by the application through COM.
        public virtual extern string Name { get; }
        public virtual extern string FullName { get; }
        public virtual extern smStateType State { get; }
        /// <summary>
        /// Each accessor here must match one declared on Model, since ModelClass implements that
        /// interface; dropping a setter leaves Model unimplemented and the build fails.
        /// </summary>
        public virtual extern int PreviousReplications { get; set; }
        public virtual extern bool AreDemoLimitsExceeded { get; }
        public virtual extern bool QuietMode { get; set; }
        public virtual extern bool BatchMode { get; set; }
        public virtual extern bool PauseBetweenReplications { get; set; }
        public virtual extern bool RunInFullScreenMode { get; set; }
        public virtual extern SIMAN SIMAN { get; }
        public virtual extern ModelLogic ModelLogic { get; }
    }
}
