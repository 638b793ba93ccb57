/*
 * Gives default units for printed values: lengths in centimeters with meters for display, and
 * forces and moments in kN and kNm, point and per-meter; callers can replace each unit after
 * construction.
 */
using SellaVia.Measurement;

namespace HIT.Printing.Fem
{
    /// <summary>
    /// Zuständig für die Initialisierung der Einheiteninstanzen
    /// </summary>
    internal sealed class MeasurementSettings : IMeasurementSettings
    {
        public MeasurementUnit<Linear> LinearUnit { get; set; } = Linear.cm;
        public MeasurementUnit<Linear> LinearDisplayUnit { get; set; } = Linear.m;
        public MeasurementUnit<Pointload> PointloadUnit { get; set; } = Pointload.kN;
        public MeasurementUnit<PointMoment> PointMomentUnit { get; set; } = PointMoment.kNm;
        public MeasurementUnit<Lineload> LineloadUnit { get; set; } = Lineload.kN_m;
        public MeasurementUnit<LineMoment> LineMomentUnit { get; set; } = LineMoment.kNm_m;
    }
}
