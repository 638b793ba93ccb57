using System;

namespace HIT.Windows.Host
{
    static class Start
    {
        [STAThread]
        static void Main()
        {
            new Program().Main(Environment.GetCommandLineArgs());
        }
    }
}
