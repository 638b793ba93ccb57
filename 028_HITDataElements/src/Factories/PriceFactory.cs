/*
 * Estimates an element's price by adding four part prices from a new ElementPartsPrices: tension
 * bars, compound shear brackets, shear bars and the base element. The public overload turns
 * HeightOffset into a flag and passes the element's Data to the private overload, which returns 0
 * when that data is null.
 */
using HIT.Contract;
using System;
using System.Linq;

namespace HIT.Data.Elements.Factories
{
    /// <summary>
    /// This class calculates the approximate price for an element
    /// </summary>
    public class PriceFactory
    {
        /// <summary>
        /// Gets the price.
        /// </summary>
        /// <param name="dataElement">The data element.</param>
        /// <param name="heightOffset">Whether the element has a height offset.</param>
        /// <returns></returns>
        private static double GetPrice(IHit2DataElement dataElement, bool heightOffset)
        {
            if (dataElement == null)
            {
                return 0;
            }

            var prices = new ElementPartsPrices();

            double totalPrice = 0;
            // Only MVX with an offset is looked up as "MVX-OU/OD". Every other type, and MVX
            // without an offset, uses its plain MainType.
            var mainType = (heightOffset && dataElement.MainType.Equals("MVX")) ? dataElement.MainType + "-OU/OD" : dataElement.MainType;

            // Contains is a substring test, so "DD" already covers "DDL". For example, a DD
            // element with 4 tension bars is charged 4 × 2 = 8 unit prices.
            var tensionBarPrice = prices.GetTensionBarPrice(dataElement.InsulatingWidth, mainType) * dataElement.Tensionbars * ((mainType.Contains("DD") || mainType.Contains("DVL") || mainType.Contains("DDL")) ? 2 : 1);
            var csbPrice = prices.GetCSBPrice(dataElement.InsulatingWidth, mainType) * dataElement.CompoundShearBrackets;
            // Shear bars are doubled for ZDX, DD and DDL, so a ZDX element with 3 shear bars costs
            // 6 unit prices.
            var shearBarPrice = prices.GetShearBarPrice(dataElement.InsulatingWidth, mainType, dataElement.ShearbarDiameter) * dataElement.Shearbars * ((mainType.Contains("ZDX") || mainType.Contains("DD") || mainType.Contains("DDL")) ? 2 : 1);
            var basePrice = prices.GetBaseElementPrice(dataElement.InsulatingWidth, mainType, dataElement.Length);

            totalPrice = tensionBarPrice + csbPrice + shearBarPrice + basePrice;

            return totalPrice;
        }

        public static double GetPrice(IHit2Element hitElement)
        {
            // Any value other than NoOffset counts as an offset. hitElement itself must not be
            // null; only a null Data is turned into 0.
            bool heightoffset = hitElement.HeightOffset.Equals(HeightOffsetType.NoOffset) ? false : true;
            return GetPrice(hitElement.Data, heightoffset);
        }
    }
}
