using System; 
using System.Collections.Generic; 
 
namespace HIT.Data.Elements.Poco { 
    public class Hit2Diameter : AbstractPocoBase { 
        public Hit2Diameter( ) { } 
 
        public int ElementId { get; set; } 
 
        public Hit2Properties Properties { get; set; } 
 
        public int QsD { get; set; } 
 
        public int ZsD { get; set; } 
 
        /// <summary> 
        /// Indicator, ob die Achsmitte ausgeblendet wurde. 
        /// </summary> 
        public bool ExcludedHalve { get; set; } 
 
        /// <summary> 
        /// Indicator, ob die Quadranten ausgeblendet wurden. 
        /// </summary> 
        public bool QuartersExcluded { get; set; } 
 
        #region Members 
 
        /// <summary> 
        /// Instanz des <see cref="IEqualityComparer{T}"/>-Interfaces, das zwei Instanzen der <see cref="Hit2Diameter"/>-Klasse 
        /// anhand ihrer Wertinhalte vergleicht. 
        /// </summary> 
        public static readonly IEqualityComparer<Hit2Diameter> ValueComparer = new Hit2DiameterValuesComparer( ); 
 
        #endregion Members 
    } 
 
    internal class Hit2DiameterValuesComparer : IEqualityComparer<Hit2Diameter> { 
        public bool Equals(Hit2Diameter x, Hit2Diameter y) { 
            // If exactly one side is null, the result is false; if both are null, execution falls
            // through to the member comparisons.
            if (x == null ^ y == null) 
                return false; 
            // When either side has Properties loaded, the two are compared by value; only when
            // both lack them does the raw ElementId decide.
            return (x.QsD == y.QsD && 
                    x.ZsD == y.ZsD && 
                    x.ExcludedHalve == y.ExcludedHalve && 
                    x.QuartersExcluded == y.QuartersExcluded && (x.Properties != null || y.Properties != null ? 
                        Hit2Properties.ValueComparer.Equals(x.Properties, y.Properties) : 
                        x.ElementId == y.ElementId)); 
        } 
 
        /// <summary>
        /// The hash comes from the value members that Equals always compares.
        /// </summary>
        public int GetHashCode(Hit2Diameter obj) { 
            if (obj == null) 
                return 0; 
            unchecked { 
                int hash = obj.QsD; 
                hash = hash * 31 + obj.ZsD; 
                hash = hash * 31 + (obj.ExcludedHalve ? 1 : 0); 
                hash = hash * 31 + (obj.QuartersExcluded ? 1 : 0); 
                return hash; 
            } 
        } 
    } 
} 
