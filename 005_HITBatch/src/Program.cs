/*
 * Sets the program's database folders, then, only in batch mode, takes the singleton service and
 * runs it through init, load, calculation, print and save, in that order.
 */
using System;
using System.Windows;
using HIT.Services;
using HIT.Contract;
using System.IO;

namespace HIT.Batch
{
    public class Program : Application, SellaVia.Kernel.IMain
    {
        public void Main(string[] args)
        {
            // Set before the mode check, so these data folders apply in every mode.
            ProgramProperties.DatabaseDirectory = new FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).DirectoryName;
            ProgramProperties.CustomDatabaseDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "HIT");

            // In any other mode, Main only sets the two folders and returns.
            if (ProgramProperties.ProgramMode == EProgramMode.BatchMode)
            {
                var ImbAECService = ApplicationServices.getSingletonService<ImbAECService>();

                // Only Init receives the command-line arguments; the later steps take no input.
                ImbAECService.Init(args);
                ImbAECService.Load();
                ImbAECService.Calculation();
                ImbAECService.Print();
                ImbAECService.Save();                              
            }
        }
    }


}
