using TorvaZa.SolviTo.FTACommon;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// Reads and writes the FLEXnet client search path (HKLM FLEXSVR_LICENSE_FILE), which PathSync copies to the users
    internal class ClientSearchPathStore : ISearchPathStore
    {
        // Client search path: "Given Value"
        const string FLEXClientSearchPathKey = @"SOFTWARE\FLEXlm License Manager";
        const string FLEXClientSearchPathValueName = "FLEXSVR_LICENSE_FILE";

        IRegistryOp regOp;
        ITrace tracer;
        PathSync pathSync;

        public ClientSearchPathStore(ITrace tracer, IRegistryOp regOp, PathSync pathSync)
        {
            this.tracer = tracer;
            this.regOp = regOp;
            this.pathSync = pathSync;
        }

        public PathList Read()
        {
            PathList list = new PathList();
            string fullPath = regOp.HKLMRead(FLEXClientSearchPathKey, FLEXClientSearchPathValueName) as string;
            if (!string.IsNullOrEmpty(fullPath))
            {
                list.FullPath = fullPath;
            }
            return list;
        }

        public void Write(PathList list)
        {
            string fullPathForFLEXnet = list.FullPathForFLEXnet;
            regOp.HKLMWrite(FLEXClientSearchPathKey, FLEXClientSearchPathValueName, fullPathForFLEXnet, "REG_SZ", false);
            tracer.Trace(@"Setting client path ({0}) to ""{1}""", FLEXClientSearchPathValueName, fullPathForFLEXnet);
            // the users' hives get the new client path too
            pathSync.Propagate();
        }
    }
}
