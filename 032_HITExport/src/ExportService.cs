using HIT.Contract;
using HIT.Export.Excel;
using SellaVia.Common;

namespace HIT.Export
{
    public class ExportServiceFactory : IServiceFactory
    {
        public IService CreateService()
        {
            return new ExportService();
        }
    }

    /// <summary>Finds the exporter of a source: the parts list manager's list goes to an .xlsx file.</summary>
    internal class ExportService : IExportService
    {
        string IService.Name
        {
            get { return GetType().Name; }
        }

        public IExporter GetExporter(object source)
        {
            var manager = source as IPartsListManager;
            return manager == null ? null : new PartsListsExporter(manager.PartsListy);
        }
    }
}
