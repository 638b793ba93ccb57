using System;
using System.Linq;
using System.Linq.Expressions;

using HIT.Contract;
using HIT.Data.Models.Resistance;

namespace HIT.Data.Expressions
{
    /// <summary>
    /// An <c>Utility class</c> as helper to provide a valid Linq2db predicate for Resistance selection based on wished resistance values.
    /// </summary>
    public sealed class ResistanceExpressionBuilder
    {
        /// <summary>
        /// Create an expression to select the entity <see cref="HIT.Data.Models.Resistance.Resistance" /> regarding the given parameters.
        /// </summary>
        /// <param name="concrete">the type of concrete</param>
        /// <param name="height">height of concrete coverage in mm</param>
        /// <param name="shearbarDiameter">diameter of shear bar in mm</param>
        /// <param name="tensionbarDiameter">diameter of tension bar in mm</param>
        /// <param name="csb">count of compression bars (horizontal)</param>
        /// <param name="tb">count of tension bars</param>
        /// <param name="sb">count of shear bars (vertical)</param>
        /// <param name="length">bearing length in mm</param>
        /// <param name="insulatingWidthName">width of insulating layer</param>
        /// <param name="maintype">type of construction</param>
        /// <returns>expression to resolve the requested Resistance</returns>
        public Expression<Func<Models.Resistance.Resistance, bool>> Resistance(string concrete, double height, double shearbarDiameter, double tensionbarDiameter,
            int csb, int tb, int sb,
            double length,
            string insulatingWidthName,
            string maintype)
        {
            // Every condition is joined with AndAlso, so a row must match all of them. The
            // diameters are compared with exact double equality, so callers must pass the stored
            // values exactly.
            return HeightLengthConcrete(height, length, concrete)
                .AndAlso(r => r.Height.Diameter.QsD == shearbarDiameter)
                .AndAlso(r => r.Height.Diameter.ZsD == tensionbarDiameter)
                .AndAlso(r => r.Height.Diameter.Properties.CSB == csb)
                .AndAlso(r => r.Height.Diameter.Properties.TB == tb)
                .AndAlso(r => r.Height.Diameter.Properties.SB == sb)
                .AndAlso(r => r.Height.Diameter.Properties.InsulatingWidthName == insulatingWidthName)
                .AndAlso(IsMainType(maintype));
        }

        /// <summary>
        /// Create an expression to select the entity <see cref="HIT.Data.Models.Resistance.Resistance" /> regarding the given parameters.
        /// </summary>
        /// <param name="height">height of concrete coverage in mm</param>
        /// <param name="length">bearing length in mm</param>
        /// <param name="concrete">the type of concrete</param>
        /// <returns>expression to resolve the requested Resistance</returns>
        public Expression<Func<Models.Resistance.Resistance, bool>> HeightLengthConcrete(double height, double length, string concrete = null)
        {
            // The height and the length are always filtered, and both use exact equality on
            // doubles.
            Expression<Func<Models.Resistance.Resistance, bool>> predicate = r => r.Height.Height == height;

            predicate = predicate.AndAlso(r => r.Height.Diameter.Properties.Length == length);

            // Null or empty concrete means any concrete, not a concrete with an empty name.
            if (!string.IsNullOrEmpty(concrete))
                predicate = predicate.AndAlso(r => r.Concrete.Name == concrete);

            return predicate;
        }

        /// <summary>
        /// Create an expression to select the entity <see cref="HIT.Data.Models.Resistance.Resistance" /> regarding the given parameters.
        /// </summary>
        /// <param name="m1">bending moment in negative direction in kNm</param>
        /// <param name="m2">bending moment in positive direction in kNm</param>
        /// <param name="v1">shear force in negative direction in kN</param>
        /// <param name="v2">shear force in positive direction in kN</param>
        /// <returns>expression to resolve the requested Resistance</returns>
        public Expression<Func<Models.Resistance.Resistance, bool>> Resistance(double m1, double m2, double v1, double v2)
        {
            // Evaluates as ((MVX or MVXL) and Mvx) or ((MD, ZDX, ZVX, DDL, DVL) and MinMax) or
            // (any other type and Greater), so each row is checked by the rule of its own group
            // only, as in the overload with a main type.
            var mvxTypes = new[] { "MVX", "MVXL" };
            var minMaxTypes = new[] { "MD", "ZDX", "ZVX", "DDL", "DVL" };
            return 
                IsMainType(mvxTypes)
                .AndAlso(ResistanceMvx(m1, m2, v1, v2))
                .OrElse(
                IsMainType(minMaxTypes)
                    .AndAlso(ResistanceMinMax(Math.Min(m1, m2), Math.Max(m1, m2), Math.Min(v1, v2), Math.Max(v1, v2))))
                .OrElse(ResistanceGreater(m1, m2, v1, v2)
                    .AndAlso(r => !mvxTypes.Contains(r.Height.Diameter.Properties.MainType.Name) && !minMaxTypes.Contains(r.Height.Diameter.Properties.MainType.Name)));
        }

        /// <summary>
        /// Create an expression to select the entity <see cref="HIT.Data.Models.Resistance.Resistance" /> regarding the given parameters.
        /// </summary>
        /// <param name="m1">bending moment in negative direction in kNm</param>
        /// <param name="m2">bending moment in positive direction in kNm</param>
        /// <param name="v1">shear force in negative direction in kN</param>
        /// <param name="v2">shear force in positive direction in kN</param>
        /// <param name="maintype">maintype to select (D, Z, MZZ, ...)</param>
        /// <returns>expression to resolve the requested Resistance</returns>
        public Expression<Func<Models.Resistance.Resistance, bool>> Resistance(double m1, double m2, double v1, double v2, string maintype)
        {
            // Unlike the overload without a main type, only the one rule of the given group
            // applies here. Any name not listed, including null, falls back to ResistanceGreater.
            switch (maintype)
            {
                case "MVX":
                case "MVXL":
                    return ResistanceMvx(m1, m2, v1, v2);
                case "MD":
                case "ZDX":
                case "ZVX":
                case "DDL":
                case "DVL":
                    // The loads are sorted here too, so that swapped directions give the same
                    // bounds as in the combined overload.
                    return ResistanceMinMax(Math.Min(m1, m2), Math.Max(m1, m2), Math.Min(v1, v2), Math.Max(v1, v2));
                default:
                    return ResistanceGreater(m1, m2, v1, v2);
            }
        }

        /// <summary>
        /// Create an expression to filter the requested main type of <see cref="HIT.Data.Models.Resistance.Resistance" />
        /// </summary>
        /// <param name="mainType">name of the main type to filter for</param>
        /// <returns>expression to resolve the requested Result</returns>
        internal Expression<Func<Models.Resistance.Resistance, bool>> IsMainType(string mainType)
        {
            return r => r.Height.Diameter.Properties.MainType.Name == mainType;
        }

        /// <summary>
        /// Create an expression to filter any of the requested main types of <see cref="HIT.Data.Models.Resistance.Resistance" />
        /// </summary>
        /// <param name="mainTypes">names of the main types to filter for</param>
        /// <returns>expression to resolve the requested Result</returns>
        internal Expression<Func<Models.Resistance.Resistance, bool>> IsMainType(params string[] mainTypes)
        {
            // A null or empty list throws instead of returning a filter that matches everything or
            // nothing.
            if (mainTypes == null || !mainTypes.Any())
                throw new ArgumentNullException(nameof(mainTypes));
            // The first name seeds the predicate, and each further name is joined with OrElse. A
            // single name gives a plain equality check.
            var predicate = IsMainType(mainTypes.First());
            foreach (var type in mainTypes.Skip(1))
            {
                predicate = predicate.OrElse(IsMainType(type));
            }

            return predicate;
        }

        /// <summary>
        /// Create an expression to filter the requested <see cref="HIT.Contract.EInsulatingWidth" /> of <see cref="HIT.Data.Models.Resistance.HT.InsulatingWidth" />
        /// </summary>
        /// <param name="width">the expression to filter the insulating width for</param>
        /// <returns>expression to resolve the requested Result</returns>
        internal Expression<Func<Models.Resistance.Resistance, bool>> Width(string width)
        {
            // Compares against the stored name column directly, so no join to InsulatingWidth is
            // needed.
            return r => r.Height.Diameter.Properties.InsulatingWidthName == width;
        }

        /// <summary>
        /// Create an expression to filter the requested <see cref="HIT.Contract.EInsulatingWidth" /> of <see cref="HIT.Data.Models.Resistance.HT.InsulatingWidth" />
        /// </summary>
        /// <param name="width">the expression to filter the insulating width for</param>
        /// <returns>expression to resolve the requested Result</returns>
        internal Expression<Func<Models.Resistance.Resistance, bool>> Width(int width)
        {
            return r => r.Height.Diameter.Properties.InsulatingWidth.Width == width;
        }

        /// <summary>
        /// Create an expression to filter the requested <see cref="HIT.Contract.EInsulatingWidth" /> of <see cref="HIT.Data.Models.Resistance.HT.InsulatingWidth" />
        /// </summary>
        /// <param name="width">the expression to filter the insulating width for</param>
        /// <returns>expression to resolve the requested Result</returns>
        internal Expression<Func<Models.Resistance.Resistance, bool>> Width(EInsulatingWidth width)
        {
            // The enum member name is used as the stored name, so enum members and the name values
            // in the table must match exactly.
            return Width(width.ToString());
        }

        /// <summary>
        /// Create an expression to filter resistances whose utilization by the given loads stays within the cutoff
        /// </summary>
        /// <param name="m1">bending moment in negative direction in kNm</param>
        /// <param name="m2">bending moment in positive direction in kNm</param>
        /// <param name="v1">shear force in negative direction in kN</param>
        /// <param name="v2">shear force in positive direction in kN</param>
        /// <param name="maximumUtilization">cutoff value for utilization to stop more detailed searching for other results</param>
        /// <returns>expression to resolve the requested Result</returns>
        internal Expression<Func<Models.Resistance.Resistance, bool>> ResistanceMvx(double m1, double m2, double v1, double v2
            , double maximumUtilization = 1.301)
        {
            // Utilization is the larger absolute load divided by the larger absolute resistance,
            // regardless of sign or direction. For example, m1 = -40 and m2 = 30 give 40. A
            // resistance with M1 = 35 and M2 = -20 gives 35, and 40 / 35 ≈ 1.14 ≤ 1.301, so the
            // row passes. A row whose two moments are both zero gives a divisor of zero.
            Expression<Func<Models.Resistance.Resistance, bool>> matchingM =
                r => Math.Max(Math.Abs(m1), Math.Abs(m2)) / Math.Max(Math.Abs(r.M1.Value), Math.Abs(r.M2.Value)) <= maximumUtilization;
            // Shear is checked the same way as moment and on its own. A row must pass both the
            // moment check and the shear check.
            Expression<Func<Models.Resistance.Resistance, bool>> matchingV =
                r => Math.Max(Math.Abs(v1), Math.Abs(v2)) / Math.Max(Math.Abs(r.V1.Value), Math.Abs(r.V2.Value)) <= maximumUtilization;
            return matchingM.AndAlso(matchingV);
        }

        /// <summary>
        /// Create an expression to filter resistances matching the given minimum and maximum loads
        /// </summary>
        /// <param name="minM">minimum bending moment in negative direction in kNm</param>
        /// <param name="maxM">maximum bending moment in positive direction in kNm</param>
        /// <param name="minV">minimum shear force in negative direction in kN</param>
        /// <param name="maxV">maximum shear force in positive direction in kN</param>
        /// <param name="maximumUtilization">cutoff to relative allowed distance between input values and result</param>
        /// <param name="delta">stop searching after reaching delta value for mismatching</param>
        /// <returns>expression to resolve the requested Result</returns>
        internal Expression<Func<Models.Resistance.Resistance, bool>> ResistanceMinMax(double minM, double maxM, double minV, double maxV,
            double maximumUtilization = 1.301,
            double delta = 0.0001)
        {
            // The lower bound is divided by the cutoff. For example, minM = -65.05 gives -50, so
            // any M1 above -50 passes. Values within delta = 0.0001 of the bound also pass, so the
            // limit itself survives rounding.
            Expression<Func<Models.Resistance.Resistance, bool>> matchingM1 =
                r => r.M1.Value > minM / maximumUtilization ||
                     Math.Abs(r.M1.Value - (minM / maximumUtilization)) <= delta;
            // Accepts M2 below maxM / cutoff, or within delta of it. For example, maxM = 65.05
            // gives 50, so M2 = 49.99995 passes.
            Expression<Func<Models.Resistance.Resistance, bool>> matchingM2 =
                r => r.M2.Value < maxM / maximumUtilization ||
                     Math.Abs(r.M2.Value - maxM / maximumUtilization) <= delta;
            // Same rule as M1, applied to the lower shear bound.
            Expression<Func<Models.Resistance.Resistance, bool>> matchingV1 =
                r => r.V1.Value > minV / maximumUtilization ||
                     Math.Abs(r.V1.Value - minV / maximumUtilization) <= delta;
            // Same rule as M2, applied to the upper shear bound.
            Expression<Func<Models.Resistance.Resistance, bool>> matchingV2 =
                r => r.V2.Value < maxV / maximumUtilization ||
                     Math.Abs(r.V2.Value - maxV / maximumUtilization) <= delta;
            return matchingM1.AndAlso(matchingM2).AndAlso(matchingV1).AndAlso(matchingV2);
        }

        /// <summary>
        /// Create an expression to filter resistances that are greater than the given loads
        /// </summary>
        /// <param name="m1">bending moment in negative direction in kNm</param>
        /// <param name="m2">bending moment in positive direction in kNm</param>
        /// <param name="v1">shear force in negative direction in kN</param>
        /// <param name="v2">shear force in positive direction in kN</param>
        /// <param name="maximumUtilization">cutoff to relative allowed distance between input values and result</param>
        /// <param name="delta">stop searching after reaching delta value for mismatching</param>
        /// <returns>expression to resolve the requested Result</returns>
        internal Expression<Func<Models.Resistance.Resistance, bool>> ResistanceGreater(double m1, double m2, double v1, double v2,
            double maximumUtilization = 1.301, double delta = 0.0001)
        {
            // Each resistance must reach its own load divided by the cutoff. For example, m1 =
            // 65.05 gives 50, so M1 = 50 passes and M1 = 49.99995 passes through delta. Each
            // direction is compared with its sign kept, and no absolute value is taken.
            Expression<Func<Models.Resistance.Resistance, bool>> matchingM1 =
                r => r.M1.Value > m1 / maximumUtilization
                     || Math.Abs(r.M1.Value - m1 / maximumUtilization) <= delta;
            Expression<Func<Models.Resistance.Resistance, bool>> matchingM2 =
                r => r.M2.Value > m2 / maximumUtilization
                     || Math.Abs(r.M2.Value - m2 / maximumUtilization) <= delta;
            Expression<Func<Models.Resistance.Resistance, bool>> matchingV1 =
                r => r.V1.Value > v1 / maximumUtilization
                     || Math.Abs(r.V1.Value - v1 / maximumUtilization) <= delta;
            // All four checks are joined with AndAlso, so one failing direction rejects the row.
            Expression<Func<Models.Resistance.Resistance, bool>> matchingV2 =
                r => r.V2.Value > v2 / maximumUtilization
                     || Math.Abs(r.V2.Value - v2 / maximumUtilization) <= delta;
            return matchingM1.AndAlso(matchingM2).AndAlso(matchingV1).AndAlso(matchingV2);
        }

        /// <summary>
        /// Create an expression to filter fallback resistances whose utilization by the given loads stays within the cutoff
        /// </summary>
        /// <param name="m1">bending moment in negative direction in kNm</param>
        /// <param name="m2">bending moment in positive direction in kNm</param>
        /// <param name="v1">shear force in negative direction in kN</param>
        /// <param name="v2">shear force in positive direction in kN</param>
        /// <param name="maximumUtilization">cutoff value for utilization to stop more detailed searching for other fallback values</param>
        /// <returns>expression to resolve the requested Result</returns>
        internal Expression<Func<FallbackResistance, bool>> FallbackMvx(double m1, double m2, double v1, double v2
            , double maximumUtilization = 1.301)
        {
            // Same utilization rule as ResistanceMvx, applied to FallbackResistance rows. Changes
            // to one should be mirrored in the other.
            Expression<Func<FallbackResistance, bool>> matchingM =
                r => Math.Max(Math.Abs(m1), Math.Abs(m2)) / Math.Max(Math.Abs(r.M1.Value), Math.Abs(r.M2.Value)) <= maximumUtilization;
            Expression<Func<FallbackResistance, bool>> matchingV =
                r => Math.Max(Math.Abs(v1), Math.Abs(v2)) / Math.Max(Math.Abs(r.V1.Value), Math.Abs(r.V2.Value)) <= maximumUtilization;
            return matchingM.AndAlso(matchingV);
        }

        /// <summary>
        /// Create an expression to filter fallback resistances matching the given minimum and maximum loads
        /// </summary>
        /// <param name="minM">minimum bending moment in negative direction in kNm</param>
        /// <param name="maxM">maximum bending moment in positive direction in kNm</param>
        /// <param name="minV">minimum shear force in negative direction in kN</param>
        /// <param name="maxV">maximum shear force in positive direction in kN</param>
        /// <param name="maximumUtilization">cutoff to relative allowed distance between input values and fallback values</param>
        /// <param name="delta">stop searching after reaching delta value for mismatching</param>
        /// <returns>expression to resolve the requested Result</returns>
        internal Expression<Func<FallbackResistance, bool>> FallbackMinMax(double minM, double maxM, double minV, double maxV,
            double maximumUtilization = 1.301,
            double delta = 0.0001)
        {
            // Same bounds as ResistanceMinMax, applied to FallbackResistance. The comparison
            // directions and delta match that method.
            Expression<Func<FallbackResistance, bool>> matchingM1 =
                r => r.M1.Value > minM / maximumUtilization ||
                     Math.Abs(r.M1.Value - (minM / maximumUtilization)) <= delta;
            Expression<Func<FallbackResistance, bool>> matchingM2 =
                r => r.M2.Value < maxM / maximumUtilization ||
                     Math.Abs(r.M2.Value - maxM / maximumUtilization) <= delta;
            Expression<Func<FallbackResistance, bool>> matchingV1 =
                r => r.V1.Value > minV / maximumUtilization ||
                     Math.Abs(r.V1.Value - minV / maximumUtilization) <= delta;
            Expression<Func<FallbackResistance, bool>> matchingV2 =
                r => r.V2.Value < maxV / maximumUtilization ||
                     Math.Abs(r.V2.Value - maxV / maximumUtilization) <= delta;
            return matchingM1.AndAlso(matchingM2).AndAlso(matchingV1).AndAlso(matchingV2);
        }

        /// <summary>
        /// Create an expression to filter fallback resistances that are greater than the given loads
        /// </summary>
        /// <param name="m1">bending moment in negative direction in kNm</param>
        /// <param name="m2">bending moment in positive direction in kNm</param>
        /// <param name="v1">shear force in negative direction in kN</param>
        /// <param name="v2">shear force in positive direction in kN</param>
        /// <param name="maximumUtilization">cutoff to relative allowed distance between input values and fallback values</param>
        /// <param name="delta">stop searching after reaching delta value for mismatching</param>
        /// <returns>expression to resolve the requested Result</returns>
        internal Expression<Func<FallbackResistance, bool>> FallbackGreater(double m1, double m2, double v1, double v2,
            double maximumUtilization = 1.301, double delta = 0.0001)
        {
            // Same rule as ResistanceGreater, applied to FallbackResistance. Each load is divided
            // by the cutoff, and the delta tolerance applies at the bound.
            Expression<Func<FallbackResistance, bool>> matchingM1 =
                r => r.M1.Value > m1 / maximumUtilization
                     || Math.Abs(r.M1.Value - m1 / maximumUtilization) <= delta;
            Expression<Func<FallbackResistance, bool>> matchingM2 =
                r => r.M2.Value > m2 / maximumUtilization
                     || Math.Abs(r.M2.Value - m2 / maximumUtilization) <= delta;
            Expression<Func<FallbackResistance, bool>> matchingV1 =
                r => r.V1.Value > v1 / maximumUtilization
                     || Math.Abs(r.V1.Value - v1 / maximumUtilization) <= delta;
            Expression<Func<FallbackResistance, bool>> matchingV2 =
                r => r.V2.Value > v2 / maximumUtilization
                     || Math.Abs(r.V2.Value - v2 / maximumUtilization) <= delta;
            return matchingM1.AndAlso(matchingM2).AndAlso(matchingV1).AndAlso(matchingV2);
        }
    }
}
