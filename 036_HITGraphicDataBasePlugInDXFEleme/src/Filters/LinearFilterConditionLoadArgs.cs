using SellaVia.Measurement;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Filters
{
    /// <summary>
    /// Übergabeparameter an den Filter einer Linearen Elementeigenschaft.
    /// </summary>
    public class LinearFilterConditionLoadArgs : FilterConditionLoadArgs
    {
        /// <summary>
        /// Einheit der geladenen linearen Eigenschaft.
        /// </summary>
        public MeasurementUnit<Linear> Unit { get; private set; }

        /// <summary>
        /// Aktuell ausgewählte lineare Größe.
        /// </summary>
        public Linear CurrentItem { get { return (Linear)base.CurrentItem; } }

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="LinearFilterConditionLoadArgs"/>-Klasse.
        /// </summary>
        public LinearFilterConditionLoadArgs(string database, IFilterCondition currentCondition, MeasurementUnit<Linear> unit)
            : base(database, currentCondition)
        {
            // The unit is fixed at construction; CurrentItem is cast from the base value and
            // throws if that value is not a Linear.
            this.Unit = unit;
        }
    }
}
