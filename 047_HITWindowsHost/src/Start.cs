using System;
using HIT.Contract;

namespace HIT.Windows.Host
{
    static class Start
    {
        /// <summary>
        /// Sets the mode this program runs under (002 builds the project explorer in FEME only),
        /// then calls the program's Main with the command line.
        /// </summary>
        [STAThread]
        static void Main()
        {
            ProgramProperties.ProgramMode = EProgramMode.FEME;
            new Program().Main(Environment.GetCommandLineArgs());
        }
    }
}
