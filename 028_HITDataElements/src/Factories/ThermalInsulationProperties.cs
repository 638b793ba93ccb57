using System;
using System.Collections.Generic;
using System.Linq;

namespace HIT.Data.Elements.Factories
{
    /// <summary>
    /// This class handles all the thermal insulation aspects
    /// </summary>
    public class ThermalInsulationProperties
    {
        /// <summary>
        /// Keys carry the "HIT-" prefix, while callers pass only the main type.
        /// </summary>
        private IDictionary<string, double> _correctionFactor = new Dictionary<string, double>();
        private string _prefix = "HIT";

        /// <summary>
        /// Initializes a new instance of the <see cref="ThermalInsulationProperties"/> class.
        /// </summary>
        public ThermalInsulationProperties()
        {
            SetCorrectionFactor();
        }

        /// <summary>
        /// Sets the correction factor.
        /// </summary>
        private void SetCorrectionFactor()
        {
            // Add throws on a duplicate key, so each type may appear here only once.
            _correctionFactor.Add("HIT-MVX", 0.84);
            _correctionFactor.Add("HIT-ZVX", 0.79);
            _correctionFactor.Add("HIT-ZDX", 0.73);
            _correctionFactor.Add("HIT-DD", 0.83);
            _correctionFactor.Add("HIT-MVXL", 0.84);
            _correctionFactor.Add("HIT-DDL", 0.83);
            _correctionFactor.Add("HIT-DVL", 0.83);
        }

        /// <summary>
        /// Tries the get.
        /// </summary>
        /// <param name="dict">The dictionary.</param>
        /// <param name="mainType">Type of the main.</param>
        /// <returns></returns>
        private double TryGet(IDictionary<string, double> dict, string mainType)
        {
            // For example, main type "MVX" is looked up as "HIT-MVX".
            var key = _prefix + "-" + mainType;
            if (!dict.Keys.Contains(key))
            {
                // A type with no entry, such as MV or FK, gets a factor of 0, which turns the
                // equivalent conductivity into 0 as well.
                return 0;
            }

            return dict[key];
        }

        /// <summary>
        /// Gets the correction factor.
        /// </summary>
        /// <param name="mainType">Type of the main.</param>
        /// <returns></returns>
        public double GetCorrectionFactor(string mainType)
        {
            return TryGet(_correctionFactor, mainType);
        }
    }
}
