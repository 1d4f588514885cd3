using TorvaZa.SolviTo.FTACommon;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// Reads and writes the top-level FLEXnet search path (server and CLC)
    internal class ServerSearchPathStore : ISearchPathStore
    {
        // Server installed search path: "Given Value"
        const string FLEXServiceSearchPathKey = @"SOFTWARE\FLEXlm License Manager\SolviTo Activation Service";
        const string FLEXServiceSearchPathValueName = "License";

        // Server command-line search path: "Given Value"
        const string FLEXCmdLineServerSearchPathKey = @"SOFTWARE\FLEXlm License Manager";
        const string FLEXCmdLineServerSearchPathValueName = "LM_LICENSE_FILE";

        IRegistryOp regOp;
        ITrace tracer;

        public ServerSearchPathStore(ITrace tracer, IRegistryOp regOp)
        {
            this.tracer = tracer;
            this.regOp = regOp;

            // Ensure that FLEXnet server paths initially reference the hidden dongles.
            PathList list = ReadFLEXServiceSearchPath();

            // Writes the path back only when no element points at the hidden dongle folder;
            // otherwise the registry is left unchanged.
            int index = list.FindIndex(delegate(PathElement element) { return element.EquivalentDestination(PathElementLocal.HiddenDongleFolder); } );
            if (-1 == index)
            {
                Write(list);
            }
        }

        /// <summary>
        /// Reads only the service value; the command-line value is written but never read back.
        /// </summary>
        public PathList Read()
        {
            return ReadFLEXServiceSearchPath();
        }

        public void Write(PathList list)
        {
            WriteFLEXServerSearchPath(list);
        }

        /// Set Flexnet server search paths
        private void WriteFLEXServerSearchPath(PathList path)
        {
            // update cmd-line server too (not that we use it)
            WriteCmdLineServerSearchPath(path);
            // update service search path
            WriteServiceSearchPath(path);
        }

        private PathList ReadPathList(string keyName, string valueName)
        {
            PathList list = new PathList();
            string fullPath = regOp.HKLMRead(keyName, valueName) as string;
            // A missing or empty value gives an empty list.
            if (string.IsNullOrEmpty(fullPath))
            {
                return list;
            }
            list.FullPath = fullPath;
            return list;
        }

        private void WritePathList(string keyName, string valueName, PathList list)
        {
            string fullPathForFLEXnet = list.FullPathForFLEXnet;
            regOp.HKLMWrite(keyName, valueName, fullPathForFLEXnet, "REG_SZ", false);
            tracer.Trace(@"Setting server path ({0}) to ""{1}""", valueName, fullPathForFLEXnet);
        }

        /// Retrives the SolviTo Activation Service search path
        private PathList ReadFLEXServiceSearchPath()
        {
            return ReadPathList(FLEXServiceSearchPathKey, FLEXServiceSearchPathValueName);
        }

        private void WriteServiceSearchPath(PathList serverPath)
        {
            WritePathList(FLEXServiceSearchPathKey, FLEXServiceSearchPathValueName, serverPath);
        }

        /// Retrieves "FLEXlm client server search path" from the runtime environment (ostensibly, the client
        /// is co-located with the server).
        private PathList ReadCmdLineServerSearchPath()
        {
            return ReadPathList(FLEXCmdLineServerSearchPathKey, FLEXCmdLineServerSearchPathValueName);
        }

        /// Stores "FLEXlm client server search path" in the runtime environment.
        private void WriteCmdLineServerSearchPath(PathList serverPath)
        {
            WritePathList(FLEXCmdLineServerSearchPathKey, FLEXCmdLineServerSearchPathValueName, serverPath);
        }
    } 
}
