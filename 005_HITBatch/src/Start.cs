using System;
using HIT.Contract;

// 042's printed pages read the entry assembly's description.
[assembly: System.Reflection.AssemblyDescription("1.0")]

namespace HIT.Batch
{
    /// <summary>
    /// The start in place of the missing launcher: it sets the switch this program runs under and
    /// calls the program's Main with the command line (args[1]: the exchange file 038 reads).
    /// </summary>
    public static class Start
    {
        [STAThread]
        public static void Main()
        {
            ProgramProperties.ProgramMode = EProgramMode.BatchMode;
            new Program().Main(Environment.GetCommandLineArgs());
        }
    }
}
