/*
 * Declares the run settings, model information and indexed values of the SIMAN interface on
 * SIMANClass as extern properties, so each get or set is carried out outside managed code.
 */
namespace Arena
{
    public partial class SIMANClass
    {
        // Run settings, model information and indexed values, supplied by the application through COM.
        public virtual extern string OptQuestInfo { get; }
        public virtual extern double RunEndTime { get; set; }
        /// <summary>
        /// Implemented explicitly, so only a SIMAN-typed reference can reach it; SIMAN redeclares
        /// this property with new.
        /// </summary>
        extern int SIMAN.RunMaximumReplications { get; set; }
        public virtual extern bool InitializeStatisticsBetweenReplications { get; set; }
        public virtual extern SIMANIndexedValue VariableArrayValue { get; }
        public virtual extern SIMANIndexedValue InitialVariableArrayValue { get; }
        public virtual extern SIMANIndexedValue ResourceCapacityFractional { get; }
        public virtual extern SIMANIndexedValue InitialResourceCapacityFractional { get; }
    }
}
