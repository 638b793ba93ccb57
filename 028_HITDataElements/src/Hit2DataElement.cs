/*
 * Carries the data of one element as a flat, serializable record: prefix, main type, insulating
 * width, length, bar and bracket counts, bar diameters, height, concrete cover, concrete and the
 * M1, M2, V1 and V2 values. Every setter is internal, so only code inside this assembly can fill
 * it, and other code can only read it.
 */
using System; 
 
namespace HIT.Data.Elements { 
    using Contract; 
 
    [Serializable] 
    internal class Hit2DataElement : IHit2DataElement { 
        public Hit2DataElement( ) { } 
 
        public string Prefix { 
            get; 
            internal set; 
        } 
 
        public string MainType { 
            get; 
            internal set; 
        } 
 
        public EInsulatingWidth InsulatingWidth { 
            get; 
            internal set; 
        } 
 
        /// <summary>
        /// If this Length is passed to ElementPartsPrices.GetBaseElementPrice, it gets a nonzero
        /// price only when it is exactly 250, 333, 500 or 1000 and its key is listed.
        /// </summary>
        public double Length { 
            get; 
            internal set; 
        } 
 
        public int Tensionbars { 
            get; 
            internal set; 
        } 
 
        public int Shearbars { 
            get; 
            internal set; 
        } 
 
        public int CompoundShearBrackets { 
            get; 
            internal set; 
        } 
 
        public double TensionbarDiameter { 
            get; 
            internal set; 
        } 
 
        public double ShearbarDiameter { 
            get; 
            internal set; 
        } 
 
        public double Height { 
            get; 
            internal set; 
        } 
 
        public double ConcreteCover { 
            get; 
            internal set; 
        } 
 
        public string Concrete { 
            get; 
            internal set; 
        } 
 
        public double M1 { 
            get; 
            internal set; 
        } 
 
        public double M2 { 
            get; 
            internal set; 
        } 
 
        public double V1 { 
            get; 
            internal set; 
        } 
 
        public double V2 { 
            get; 
            internal set; 
        } 
    } 
} 
