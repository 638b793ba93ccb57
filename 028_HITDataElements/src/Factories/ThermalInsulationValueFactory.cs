/*
 * Computes a combined lambda value for an element as an area-weighted mix of per-part lambdas over
 * its Length × Height section. Parts are tension bars, shear bars, compound shear brackets, clips,
 * and the mortar that fills the rest. The weighted sum is multiplied by a per-type correction
 * factor from ThermalInsulationProperties. getReq converts that value into a resistance using the
 * insulating width.
 */
using HIT.Contract;
using System;

namespace HIT.Data.Elements.Factories
{
    /// <summary>
    /// This class calculate the thermal insulation value of an element
    /// </summary>
    public class ThermalInsulationValueFactory
    {
        /// <summary>
        /// Gets the lambda eq ti.
        /// </summary>
        /// <param name="hitElement">The hit element.</param>
        /// <returns></returns>
        public static double getLambdaEqTi(IHit2Element hitElement)
        {
            // The null-conditional also turns a null hitElement into 0.
            if (hitElement?.Data == null)
            {
                return 0;
            }
            var ti = new ThermalInsulationProperties();
            
            // Types not in the table (only MVX, ZVX, ZDX, DD, MVXL, DDL and DVL are listed) get 0,
            // which makes the result 0. getReq then divides by zero and yields infinity for a
            // positive width.
            var correctionfactor = ti.GetCorrectionFactor(hitElement.Data.MainType);

            // Calculation for the reinforcement (tension bars)
            var tensionbardiameter = (hitElement.Data.MainType.Contains("DVL") || hitElement.Data.MainType.Contains("DDL")) ? 14 : 10.5; // 10,5 standard tensionbardiameter
            // This uses the fixed diameter above, not the element's TensionbarDiameter. For
            // example, a DD element with 4 bars gives π/4 · 10.5² ≈ 86.6, × 4 × 2 ≈ 692.7.
            var vkreinforcementTb = (Math.PI / 4 * Math.Pow(tensionbardiameter, 2)) * hitElement.Data.Tensionbars * ((hitElement.Data.MainType.Contains("DD") || hitElement.Data.MainType.Contains("DVL") || hitElement.Data.MainType.Contains("DDL")) ? 2 : 1);
            var lambdareinforcementTb = 15;

            // Calculation for the reinforcement (shearbars)
            var vkreinforcementSb = (Math.PI / 4 * Math.Pow(hitElement.Data.ShearbarDiameter, 2)) * hitElement.Data.Shearbars * ((hitElement.Data.MainType.Contains("ZDX") || hitElement.Data.MainType.Contains("DD") || hitElement.Data.MainType.Contains("DDL")) ? 2 : 1);
            var lambdareinforcementSb = 15;

            // Calculation for the compound shearbrackets
            var vkreinforcementCsb = 2490 * hitElement.Data.CompoundShearBrackets;
            var lambdareinforcementCsb = 1.45;

            const double vClipPerMeter = 10.0;
            const double lambdaClipBetonwerk = 0.17;
            // For example, length 1000 gives a clip area of 10000.
            var vkreinforcementClip = vClipPerMeter * hitElement.Data.Length;

            // Mortar is whatever the other parts leave of the section. With length 1000 and height
            // 160 the section is 160000.
            var vkmortar = hitElement.Data.Length * hitElement.Data.Height - vkreinforcementTb - vkreinforcementSb - vkreinforcementCsb - vkreinforcementClip;
            var lambdamortar = 0.035;

            // Each area is weighted by its lambda, divided by the whole section and scaled by the
            // correction factor. Without the division the result would grow with element size.
            Double lambdatot = (vkreinforcementTb * lambdareinforcementTb + vkreinforcementSb * lambdareinforcementSb + vkreinforcementCsb * lambdareinforcementCsb + vkreinforcementClip * lambdaClipBetonwerk + vkmortar * lambdamortar) / (hitElement.Data.Length * hitElement.Data.Height) * correctionfactor;

            return lambdatot;
        }

        /// <summary>
        /// Gets the requ.
        /// </summary>
        /// <param name="hitElement">The hit element.</param>
        /// <returns></returns>
        public static double getReq(IHit2Element hitElement)
        {
            if (hitElement?.Data == null)
            {
                return 0;
            }
            var lambdatot = getLambdaEqTi(hitElement);

            // Uses the enum's underlying integer. If that were 80, the width would be 0.08, and
            // with a lambda of 0.2 the result would be 5 × 0.08 = 0.4.
            return (1 / lambdatot) * (((int)hitElement.Data.InsulatingWidth) / 1000.0);
        }
    }
}
