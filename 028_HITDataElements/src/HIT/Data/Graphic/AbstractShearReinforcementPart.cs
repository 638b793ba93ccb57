using HIT.Contract; 
 
namespace HIT.Data.Graphic { 
    using Contract; 
     
    /// <summary> 
    ///     Abstrakte Implementierung eines Elements, das Auflager einer Querkraftbewehrung sein kann. 
    /// </summary> 
    public abstract class AbstractShearReinforcementPart : IShearReinforcementPart { 
        /// <summary> 
        ///     Erstellt eine neue und leere Instanz der <see cref="AbstractShearReinforcementPart" />-Klasse. 
        /// </summary> 
        public AbstractShearReinforcementPart( ) { } 
 
        /// <summary> 
        ///     Ruft einen Wert ab oder legt einen Wert fest, ob das entsprechende Auflager einer Querkraftbewehrung an der 
        ///     entsprechenden Position aus nichtrostendem Stahl ist. 
        /// </summary> 
        /// 
        /// <value> 
        ///     <c>true</c>, wenn das Auflager an der entsprechenden Position aus nichtrostendem Stahl ist, andernfalls 
        ///     <c>false</c>. 
        /// </value> 
        public bool IsStainlessSteel { get; set; } 
    } 
} 
