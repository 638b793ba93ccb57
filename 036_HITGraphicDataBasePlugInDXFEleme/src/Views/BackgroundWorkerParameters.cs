/*
 * Carry the inputs for background workers: a database with a design code, or a database with a
 * component thickness.
 */
using SellaVia.Measurement;
namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Views
{
    internal class Hit2BackgroundWorkerParameter
    {
        public string DataBase { get; set; }
        public string DesignCode { get; set; }
    }

    internal class HeightOffsetBackgroundWorkerParameter
    {
        public string DataBase { get; set; }
        public IMeasureable ComponentThickness { get; set; }
    }
}
