/*
 * Holds optional filter criteria for the Hit2 record chain and tests records against them. Any
 * criterion left null, or empty for strings, matches anything. The Predicate overloads form a
 * cascade from Resistance to Height to Diameter to Properties: each checks the linked parent
 * record through the next overload before checking its own fields, and returns false at the first
 * mismatch. The builder is XML-serializable, can be cloned through its copy constructor, and
 * compares and hashes by all seventeen criteria. A new criterion must be added to the copy
 * constructor, Equals, GetHashCode and the matching Predicate overload together.
 */
using System; 
using System.Linq; 
using System.Reflection; 
using System.Xml.Serialization; 
using FentaVan.Extensions; 
using HIT.Contract; 
 
namespace HIT.Data.Elements.Poco { 
    /// <summary> 
    /// Beschreibt einen Objekt, welches leere Werte akepziert. 
    /// </summary> 
    [Serializable] 
    public sealed class PocoPredicateBuilder : IEquatable<PocoPredicateBuilder>, ICloneable { 
        public PocoPredicateBuilder( ) { } 
 
        /// <summary>
        /// Copies every criterion one by one. Because each one is a string or a nullable value, the
        /// copy shares nothing mutable with the source, so Clone returns an independent builder.
        /// </summary>
        public PocoPredicateBuilder(PocoPredicateBuilder builder) { 
            builder.ThrowIfNull( "builder" ); 
 
            Prefix = builder.Prefix; 
            InsulatingWidth = builder.InsulatingWidth; 
            MainType = builder.MainType; 
            TB = builder.TB; 
            SB = builder.SB; 
            CSB = builder.CSB; 
            Length = builder.Length; 
            QsD = builder.QsD; 
            ZsD = builder.ZsD; 
            ExcludedHalve = builder.ExcludedHalve; 
            QuartersExcluded = builder.QuartersExcluded; 
            Height = builder.Height; 
            Concrete = builder.Concrete; 
            M1 = builder.M1; 
            M2 = builder.M2; 
            V1 = builder.V1; 
            V2 = builder.V2; 
        } 
         
        /// <summary>
        /// IsNullable = true makes XmlSerializer write an unset criterion as an element marked
        /// xsi:nil instead of leaving it out.
        /// </summary>
        [XmlElement(IsNullable = true)] 
        public string Prefix { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public EInsulatingWidth? InsulatingWidth { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public string MainType { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public int? TB { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public int? SB { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public int? CSB { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public double? Length { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public int? QsD { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public int? ZsD { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public bool? ExcludedHalve { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public bool? QuartersExcluded { get; set; } 
 
        [XmlElement( IsNullable = true )] 
        public double? Height { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public string Concrete { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public double? M1 { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public double? M2 { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public double? V1 { get; set; } 
 
        [XmlElement(IsNullable = true)] 
        public double? V2 { get; set; } 
 
        object ICloneable.Clone( ) { return Clone( ); } 
 
        /// <summary>
        /// Compares all seventeen criteria with Object.Equals. Two unset values match each other,
        /// and an unset value never matches a set one. The comparison is exact, so a Length of 500
        /// and one of 500.0000001 differ.
        /// </summary>
        public bool Equals(PocoPredicateBuilder other) { 
            other.ThrowIfNull( "other" ); 
            return Object.Equals( Prefix, other.Prefix ) && 
                   Object.Equals( InsulatingWidth, other.InsulatingWidth ) && 
                   Object.Equals( MainType, other.MainType ) && 
                   Object.Equals( TB, other.TB ) && 
                   Object.Equals( SB, other.SB ) && 
                   Object.Equals( CSB, other.CSB ) && 
                   Object.Equals( Length, other.Length ) && 
                   Object.Equals( QsD, other.QsD ) && 
                   Object.Equals( ZsD, other.ZsD ) && 
                   Object.Equals( ExcludedHalve, other.ExcludedHalve ) && 
                   Object.Equals( QuartersExcluded, other.QuartersExcluded ) && 
                   Object.Equals( Height, other.Height ) && 
                   Object.Equals( Concrete, other.Concrete ) && 
                   Object.Equals( M1, other.M1 ) && 
                   Object.Equals( M2, other.M2 ) && 
                   Object.Equals( V1, other.V1 ) && 
                   Object.Equals( V2, other.V2 ); 
        } 
 
        /// <summary>
        /// The class is sealed, so the IsAssignableFrom test passes only for another
        /// PocoPredicateBuilder. Null or any other object returns false before the typed overload
        /// runs.
        /// </summary>
        public override bool Equals(object obj) { 
            if (obj == null) 
                return false; 
            return (typeof( PocoPredicateBuilder ).IsAssignableFrom( obj.GetType( ) ) && Equals( (PocoPredicateBuilder)obj )); 
        } 
 
        /// <summary>
        /// XORs the hashes of all criteria, and unset ones add 0. Equal builders hash alike, but
        /// equal values in two fields cancel out: with TB = 2 and SB = 2 and all else unset, the
        /// hash is 2 ^ 2 = 0, the same as for an empty builder.
        /// </summary>
        public override int GetHashCode( ) { 
            return GetHashCode( Prefix ) ^ 
                   GetHashCode( InsulatingWidth ) ^ 
                   GetHashCode( MainType ) ^ 
                   GetHashCode( TB ) ^ 
                   GetHashCode( SB ) ^ 
                   GetHashCode( CSB ) ^ 
                   GetHashCode( Length ) ^ 
                   GetHashCode( QsD ) ^ 
                   GetHashCode( ZsD ) ^ 
                   GetHashCode( ExcludedHalve ) ^ 
                   GetHashCode( QuartersExcluded ) ^ 
                   GetHashCode( Height ) ^ 
                   GetHashCode( Concrete ) ^ 
                   GetHashCode( M1 ) ^ 
                   GetHashCode( M2 ) ^ 
                   GetHashCode( V1 ) ^ 
                   GetHashCode( V2 ); 
        } 
 
        /// <summary>
        /// Uses reflection to list only the properties whose value is not null, as 'Name : value'
        /// pairs joined by '; ', and returns an empty string when nothing is set. An empty-string
        /// criterion is not null, so it is listed even though Predicate ignores it.
        /// </summary>
        public override string ToString( ) { 
            object instace = this; 
            var boundProps = GetType( ).GetProperties( BindingFlags.Public | BindingFlags.Instance ) 
                                   .Where( prop => prop.GetValue( instace, null ) != null ) 
                                   .ToList( ); 
            if (boundProps.Count == 0) 
                return String.Empty; 
            // Pads every name to the longest listed name. With Prefix and TB set, the longest is
            // Prefix at 6 letters, the format becomes '{0,-6} : {1}', and TB prints as 'TB     :
            // 3'.
            string format = string.Format( "{{0,-{0}}} : {{1}}", 
                                           boundProps.Max( prp => prp.Name.Length ) ); 
            return string.Join( "; ", boundProps.Select( prop => string.Format( format, prop.Name, prop.GetValue( instace, null ) ) ) ); 
        } 
 
        public PocoPredicateBuilder Clone( ) { return new PocoPredicateBuilder( this ); } 
 
        /// <summary>
        /// An unset value type hashes to 0, which fits its meaning as a wildcard.
        /// </summary>
        private int GetHashCode<T>(T? nullable) where T : struct { 
            if (nullable.HasValue) 
                return nullable.Value.GetHashCode( ); 
            return 0; 
        } 
 
        /// <summary>
        /// Null and empty strings both hash to 0. Equals still tells them apart; the two simply
        /// share a hash.
        /// </summary>
        private int GetHashCode(string str) { 
            if (String.IsNullOrEmpty( str )) 
                return 0; 
            return str.GetHashCode( ); 
        } 
 
        /// <summary>
        /// A null record fails. After that, MainType, Prefix, InsulatingWidth, TB, SB, CSB and
        /// Length are checked in that order, each only when it is set, and the method returns false
        /// at the first mismatch.
        /// </summary>
        public bool Predicate(Hit2Properties poco) { 
            bool boolResult = poco != null; 
            if (!boolResult) return boolResult; 
            // String.Equals compares ordinally and case-sensitively, so 'zvx' does not match
            // 'ZVX'.
            if (!String.IsNullOrEmpty( MainType )) { 
                boolResult = boolResult & (String.Equals( poco.MainType, MainType )); 
                if (!boolResult) return boolResult; 
            } 
 
            if (!String.IsNullOrEmpty( Prefix )) { 
                boolResult = boolResult & (String.Equals( poco.Prefix, Prefix )); 
                if (!boolResult) return boolResult; 
            } 
 
            // Object.Equals boxes the record's value and the set nullable to the same type, so
            // this is a plain value comparison.
            if (InsulatingWidth.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.InsulatingWidth, InsulatingWidth )); 
                if (!boolResult) return boolResult; 
            } 
 
            if (TB.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.TB, TB )); 
                if (!boolResult) return boolResult; 
            } 
 
            if (SB.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.SB, SB )); 
                if (!boolResult) return boolResult; 
            } 
             
            if (CSB.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.CSB, CSB )); 
                if (!boolResult) return boolResult; 
            } 
             
             
            // Length is compared exactly: a criterion of 500 matches only a record Length of
            // exactly 500, not 499.999. As the last check, it returns its result directly.
            if (Length.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.Length, Length )); 
                return boolResult; 
            } 
 
            return boolResult; 
        } 
 
        /// <summary>
        /// Checks the linked Properties through the properties overload first, then QsD, ZsD and
        /// the two exclusion flags. When Properties is null, all properties-level criteria are
        /// skipped, so the diameter can still pass on its own fields alone.
        /// </summary>
        public bool Predicate(Hit2Diameter poco) { 
            bool boolResult = poco != null; 
            if (!boolResult) 
                return false; 
 
            if (poco.Properties != null) { 
                boolResult = boolResult & (Predicate( poco.Properties )); 
                if (!boolResult) 
                    return false; 
            } 
 
            if (QsD.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.QsD, QsD )); 
                if (!boolResult) 
                    return false; 
            } 
 
            if (ZsD.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.ZsD, ZsD )); 
                if (!boolResult) 
                    return false; 
            } 
 
            if (ExcludedHalve.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.ExcludedHalve, ExcludedHalve )); 
                if (!boolResult) 
                    return false; 
            } 
 
            if (QuartersExcluded.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.QuartersExcluded, QuartersExcluded )); 
                return boolResult; 
            } 
 
            return boolResult; 
        } 
 
        /// <summary>
        /// Same pattern one level up: the linked Diameter, and through it its Properties, is
        /// checked before Height. A height with no Diameter is tested on Height alone.
        /// </summary>
        public bool Predicate(Hit2Height poco) { 
            bool boolResult = poco != null; 
            if (!boolResult) 
                return false; 
 
            if (poco.Diameter != null) { 
                boolResult = boolResult & (Predicate( poco.Diameter )); 
                if (!boolResult) 
                    return false; 
            } 
 
            // Height is compared exactly as a double.
            if (Height.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.Height, Height )); 
                return boolResult; 
            } 
 
            return boolResult; 
        } 
 
        /// <summary>
        /// Top of the cascade: it checks the linked Height chain, then Concrete, M1, M2, V1 and V2.
        /// ElementId and the Is1_3VRdStatisfied flag are not part of any criterion.
        /// </summary>
        public bool Predicate(Hit2Resistance poco) { 
            bool boolResult = poco != null; 
            if (!boolResult) 
                return false; 
 
            if (poco.Height != null) { 
                boolResult = boolResult & (Predicate( poco.Height )); 
                if (!boolResult) 
                    return false; 
            } 
 
            // Like MainType and Prefix, Concrete acts as a wildcard when it is null or empty; a
            // set value must match exactly.
            if (!String.IsNullOrEmpty( Concrete )) { 
                boolResult = boolResult & (Object.Equals( poco.Concrete, Concrete )); 
                if (!boolResult) 
                    return false; 
            } 
 
            if (M1.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.M1, M1 )); 
                if (!boolResult) 
                    return false; 
            } 
 
            if (M2.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.M2, M2 )); 
                if (!boolResult) 
                    return false; 
            } 
 
            if (V1.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.V1, V1 )); 
                if (!boolResult) 
                    return false; 
            } 
 
            if (V2.HasValue) { 
                boolResult = boolResult & (Object.Equals( poco.V2, V2 )); 
                return boolResult; 
            } 
 
            return boolResult; 
        } 
    } 
} 
