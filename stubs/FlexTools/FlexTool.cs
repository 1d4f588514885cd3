// Stand-in for the FlexNet licence server tools lmreread.exe ("-vendor flexsvr") and lmdown.exe
// ("-force -vendor flexsvr -q"), which can't be had here. There is no licence server to reread or shut
// down, so each refuses: it says so on standard error and exits with a failure code.
using System;

namespace FlexTools
{
    public static class FlexTool
    {
        public static int Main(string[] args)
        {
            string tool = AppDomain.CurrentDomain.FriendlyName;
            Console.Error.WriteLine("{0} {1}: cannot connect to license server system (stand-in: no licence server here)",
                tool, string.Join(" ", args));
            return 1;
        }
    }
}
