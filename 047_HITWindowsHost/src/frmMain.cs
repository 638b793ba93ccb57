using HIT.Contract;
using HIT.Project;

namespace HIT.Windows.Host
{
    partial class frmMain
    {
        /// <summary>
        /// Represents the IResultController implementation.
        /// </summary>
        private IResultController resultController = new ResultController();
    }
}
