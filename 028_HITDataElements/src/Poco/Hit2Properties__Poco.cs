using System.Collections.Generic; 
using HIT.Contract; 
 
namespace HIT.Data.Elements.Poco { 
    /// <summary> 
    ///     Repräsentierte eine Instanz eines bestimmten Elements, das unabhängig von den jeweilig angegebenen Maßen ist. 
    /// </summary> 
    public class Hit2Properties : AbstractPocoBase { 
        public Hit2Properties( ) { } 
 
        public string Prefix { get; set; } 
 
        public EInsulatingWidth InsulatingWidth { get; set; } 
 
        public string MainType { get; set; } 
 
        public int TB { get; set; } 
 
        public int SB { get; set; } 
 
        public int CSB { get; set; } 
 
        public double Length { get; set; } 
 
        #region Members 
 
        /// <summary> 
        /// Instanz des <see cref="IEqualityComparer{T}"/>-Interfaces, das zwei Instanzen der <see cref="Hit2Properties"/>-Klasse 
        /// anhand ihrer Wertinhalte vergleicht. 
        /// </summary> 
        public static readonly IEqualityComparer<Hit2Properties> ValueComparer = new Hit2PropertiesValuesComparer( ); 
 
        #endregion Members 
    } 
 
    internal class Hit2PropertiesValuesComparer : IEqualityComparer<Hit2Properties> { 
        public bool Equals(Hit2Properties x, Hit2Properties y) { 
            // Exactly one null returns false here.
            if (x == null ^ y == null) 
                return false; 
            // Every descriptive field takes part, and Length is compared as an exact double. Id is
            // ignored, so two stored rows with equal values compare equal.
            return x.CSB == y.CSB && 
                   x.InsulatingWidth == y.InsulatingWidth && 
                   x.Length == y.Length && 
                   x.MainType == y.MainType && 
                   x.Prefix == y.Prefix && 
                   x.SB == y.SB && 
                   x.TB == y.TB; 
        } 
 
        /// <summary>
        /// The hash uses the same value fields as Equals and ignores Id, so records with equal values
        /// land in the same bucket.
        /// </summary>
        public int GetHashCode(Hit2Properties obj) { 
            if (obj == null) 
                return 0; 
            unchecked {
                int hash = obj.CSB;
                hash = (hash * 397) ^ EqualityComparer<EInsulatingWidth>.Default.GetHashCode(obj.InsulatingWidth);
                hash = (hash * 397) ^ obj.Length.GetHashCode();
                hash = (hash * 397) ^ (obj.MainType != null ? obj.MainType.GetHashCode() : 0);
                hash = (hash * 397) ^ (obj.Prefix != null ? obj.Prefix.GetHashCode() : 0);
                hash = (hash * 397) ^ obj.SB;
                hash = (hash * 397) ^ obj.TB;
                return hash;
            }
        } 
    } 
} 
