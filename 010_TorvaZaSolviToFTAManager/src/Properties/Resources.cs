namespace TorvaZa.SolviTo.FTAManager.Properties
{
    using System.Drawing;

    /// <summary>
    /// The manager's images, read from the assembly's embedded resources.
    /// </summary>
    internal static class Resources
    {
        internal static Bitmap activationcert
        {
            get { return Load("activationcert.png"); }
        }

        private static Bitmap Load(string name)
        {
            System.IO.Stream stream = typeof(Resources).Assembly.GetManifestResourceStream("TorvaZa.SolviTo.FTAManager.Properties." + name);
            return new Bitmap(stream);
        }
    }
}
