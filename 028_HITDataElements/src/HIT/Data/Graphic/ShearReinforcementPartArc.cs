using System.Diagnostics; 
 
namespace HIT.Data.Graphic { 
    using Contract; 
 
    /// <summary> 
    ///     Implementierung eines Auflagers eines Querkraftbewehrungselements auf einer Kreisbahn. 
    /// </summary> 
    [DebuggerDisplay( "Start = {ArcStart}, End = {ArcEnd}, Radius = {Radius}, Mx = {Mx}, My = {My}, StainlessSteel = {IsStainlessSteel}" )] 
    public sealed class ShearReinforcementPartArc : AbstractShearReinforcementPart, IShearReinforcementPartArc { 
        /// <summary> 
        ///     Erstellt eine neue und leere Instanz der <see cref="ShearReinforcementPartArc" />-Klasse. 
        /// </summary> 
        public ShearReinforcementPartArc( ) { } 
 
        /// <summary> 
        ///     Erstellt eine neue Instanz der <see cref="ShearReinforcementPartArc" />-Klasse mit den angegebenen Parametern. 
        /// </summary> 
        /// 
        /// <param name="arcStart"> 
        ///     Startwinkel der entsprechenden Kreisbahn. 
        /// </param> 
        /// <param name="arcEnd"> 
        ///     Endwinkel der entsprechenden Kreisbahn. 
        /// </param> 
        /// <param name="mx"> 
        ///     x-Koordinate des Mittelpunkts der entsprechenden Kreisbahn. 
        /// </param> 
        /// <param name="my"> 
        ///     y-Koordinate des Mittelpunkts der entsprechenden Kreisbahn. 
        /// </param> 
        /// <param name="radius"> 
        ///     Der Radius der entsprechenden Kreisbahn. 
        /// </param> 
        /// <param name="isStainlessSteel"> 
        ///     Wert, ob das entsprechende Auflager aus nichtrostendem Stahl ist. 
        /// </param> 
        public ShearReinforcementPartArc(double arcStart, double arcEnd, double mx, double my, double radius, bool isStainlessSteel) { 
            // The constructor only copies its arguments; it does not check that the radius is
            // positive or that the start angle is below the end angle.
            ArcStart = arcStart; 
            ArcEnd = arcEnd; 
            Mx = mx; 
            My = my; 
            Radius = radius; 
            IsStainlessSteel = isStainlessSteel; 
        } 
 
        /// <summary> 
        ///     Ruft einen Wert ab oder legt den Wert des Endwinkels der Kreisbahn fest, auf der das entsprechende Auflager einer 
        ///     Querkraftbewehrung liegt. 
        /// </summary> 
        /// 
        /// <value> 
        ///     Endwinkel der Kreisbahn, auf der das entsprechende Auflager einer Querkraftbewehrung liegt. 
        /// </value> 
        public double ArcEnd { get; set; } 
 
        /// <summary> 
        ///     Ruft einen Wert ab oder legt den Wert des Startwinkels der Kreisbahn fest, auf der das entsprechende Auflager einer 
        ///     Querkraftbewehrung liegt. 
        /// </summary> 
        /// 
        /// <value> 
        ///     Startwinkel der Kreisbahn, auf der das entsprechende Auflager einer Querkraftbewehrung liegt. 
        /// </value> 
        public double ArcStart { get; set; } 
 
        /// <summary> 
        ///     Ruft einen Wert ab oder legt den Wert der x-Koordinate des Mittelpunkts der Kreisbahn fest, auf der das 
        ///     entsprechende Auflager einer Querkraftbewehrung liegt. 
        /// </summary> 
        /// 
        /// <value> 
        ///     x-Koordinate des Mittelpunkts der Kreisbahn, auf der das entsprechende Auflager einer Querkraftbewehrung liegt. 
        /// </value> 
        public double Mx { get; set; } 
 
        /// <summary> 
        ///     Ruft einen Wert ab oder legt den Wert der y-Koordinate des Mittelpunkts der Kreisbahn fest, auf der das 
        ///     entsprechende Auflager einer Querkraftbewehrung liegt. 
        /// </summary> 
        /// 
        /// <value> 
        ///     y-Koordinate des Mittelpunkts der Kreisbahn, auf der das entsprechende Auflager einer Querkraftbewehrung liegt. 
        /// </value> 
        public double My { get; set; } 
 
        /// <summary> 
        ///     Ruft einen Wert ab oder legt den Wert des Radius der Kreisbahn fest, auf der das entsprechende Auflager einer 
        ///     Querkraftbewehrung liegt. 
        /// </summary> 
        /// 
        /// <value> 
        ///     Der Radius der Kreisbahn, auf der das entsprechende Auflager einer Querkraftbewehrung liegt. 
        /// </value> 
        public double Radius { get; set; } 
    } 
} 
