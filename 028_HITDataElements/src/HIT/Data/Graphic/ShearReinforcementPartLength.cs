using System.Diagnostics; 
 
namespace HIT.Data.Graphic { 
    using Contract; 
 
    /// <summary> 
    ///     Implementierung eines Auflagers eines Querkraftbewehrungselements als direkte Verbindung zwischen sich selbst und 
    ///     einem weiteren Element. 
    /// </summary> 
    [DebuggerDisplay( "Length = {Length}, Rotation = {Rotation}, StainlessSteel = {IsStainlessSteel}" )] 
    public sealed class ShearReinforcementPartLength : AbstractShearReinforcementPart, IShearReinforcementPartLength { 
        /// <summary> 
        ///     Erstellt eine neue und leere Instanz der <see cref="ShearReinforcementPartLength" />-Klasse. 
        /// </summary> 
        public ShearReinforcementPartLength( ) { } 
 
        /// <summary> 
        ///     Erstellt eine neue Instanz der <see cref="ShearReinforcementPartLength" />-Klasse mit den angegebenen Parametern. 
        /// </summary> 
        /// 
        /// <param name="length"> 
        ///     Die Distanz, die das entsprechende Auflager zum anderen Auflager hat. 
        /// </param> 
        /// <param name="rotation"> 
        ///     Der Winkel der Auflagerverbindung in der zweidimensionalen Betrachtungsweese des Querkraftbewehrungselements. 
        /// </param> 
        /// <param name="isStainlessSteel"> 
        ///     Wert, ob das entsprechende Auflager aus nichtrostendem Stahl ist. 
        /// </param> 
        public ShearReinforcementPartLength(double length, double rotation, bool isStainlessSteel) { 
            // Values are stored as given, with no check on sign or range, so a zero or negative
            // length is accepted.
            Length = length; 
            Rotation = rotation; 
            IsStainlessSteel = isStainlessSteel; 
        } 
 
        /// <summary> 
        ///     Ruft einen Wert ab oder legt den Wert der Distanz des Auflager zum anderen Auflager fest. 
        /// </summary> 
        /// 
        /// <value> 
        ///     Die Distanz, die das entsprechende Auflager zum anderen Auflager hat. 
        /// </value> 
        public double Length { get; set; } 
 
        /// <summary> 
        ///     Ruft einen Wert ab oder legt den Winkel der Auflagerverbindung in der zweidimensionalen Betrachtungsweese des 
        ///     Querkraftbewehrungselements fest. 
        /// </summary> 
        /// 
        /// <value> 
        ///     Der Winkel der Auflagerverbindung in der zweidimensionalen Betrachtungsweese des Querkraftbewehrungselements. 
        /// </value> 
        public double Rotation { get; set; } 
    } 
} 
