namespace Arena
{
    public partial class ModelsClass
    {
        // Number of open models, supplied by the application through COM.
        public virtual extern int Count { get; }
    }
}
