 
/*
 * Holds one resistance row: concrete, M1, M2, V1, V2 and a flag, tied to a Hit2Height by object
 * and by ElementId. PocoPredicateBuilder filters these rows.
 */
namespace HIT.Data.Elements.Poco { 
    public class Hit2Resistance : AbstractPocoBase { 
        public Hit2Resistance( ) { } 
 
        public int ElementId { get; set; } 
 
        public Hit2Height Height { get; set; } 
 
        public string Concrete { get; set; } 
 
        public double M1 { get; set; } 
 
        public double M2 { get; set; } 
 
        public double V1 { get; set; } 
 
        public double V2 { get; set; } 
 
        public bool Is1_3VRdStatisfied { get; set; } 
    } 
} 
