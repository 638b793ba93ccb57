/*
 * Records a height for an element, linked to a Hit2Diameter both by object and by ElementId. Its
 * ValueComparer treats two heights as equal when their Height values match and their Diameters
 * match by value, or, when neither has a Diameter, when their ElementIds match.
 */
using System; 
using System.Collections.Generic; 
 
namespace HIT.Data.Elements.Poco { 
    public class Hit2Height : AbstractPocoBase { 
        public Hit2Height( ) { } 
 
        public int ElementId { get; set; } 
 
        public Hit2Diameter Diameter { get; set; } 
 
        public double Height { get; set; } 
 
        #region Members 
 
        /// <summary> 
        /// Instanz des <see cref="IEqualityComparer{T}"/>-Interfaces, das zwei Instanzen der <see cref="Hit2Height"/>-Klasse 
        /// anhand ihrer Wertinhalte vergleicht. 
        /// </summary> 
        public static readonly IEqualityComparer<Hit2Height> ValueComparer = new Hit2HeightValuesComparer( ); 
 
        #endregion Members 
    } 
 
    internal class Hit2HeightValuesComparer : IEqualityComparer<Hit2Height> { 
        public bool Equals(Hit2Height x, Hit2Height y) { 
            if (x == null ^ y == null) 
                return false; 
            // If only one side has a Diameter, the diameter comparer sees one null and returns
            // false.
            return (x.Height == y.Height && 
                    (x.Diameter != null || y.Diameter != null ? Hit2Diameter.ValueComparer.Equals(x.Diameter, y.Diameter) : x.ElementId == y.ElementId)); 
        } 
 
        public int GetHashCode(Hit2Height obj) { 
            if (obj == null) 
                return 0; 
            // Hashing Height alone keeps equal records in one bucket, because Equals always
            // requires equal Heights.
            return obj.Height.GetHashCode( ); 
        } 
    } 
} 
