using System;
using System.Data;
using HIT.Data;
using HIT.Data.Elements.Poco;
using HIT.PlugIn;
using FentaVan.Extensions;
using HIT.Contract;


namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements {
    /// <summary>
    /// Bedienelement für ein Hit 2.0-Element.
    /// </summary>
    public class Hit2Element : Hit2DataRow, IHitElementWrapper {
        /// <summary>
        /// Backingfield.
        /// </summary>
        private readonly string m_name;
        /// <summary>
        /// Backingfield.
        /// </summary>
        private readonly string m_loadRange;
        /// <summary>
        /// Backingfield.
        /// </summary>
        private readonly int m_concreteCover;
        /// <summary>
        /// Backingfield.
        /// </summary>
        private readonly string m_heightOffset = string.Empty;

        /// <summary>
        /// Initialisiert eine neue Instanz des <see cref="Hit2Element"/>-Klasse.
        /// </summary>
        /// <param name="values">
        /// Datenelemente des Typenprogramms.
        /// </param>
        /// <param name="concreteCover">
        /// Endbetondeckung.
        /// </param>
        protected Hit2Element(PocoPredicateBuilder values, int concreteCover) {
            // Throws for null values before anything is copied.
            values.ThrowIfNull(nameof(values));
            // Work on a clone so that adding the cover never changes the caller's builder.
            var data = values.Clone();
            this.m_concreteCover = concreteCover;
            // Height here includes the concrete cover, and the name and load range are built from
            // that height.
            data.Height += concreteCover;

            this.Prefix = data.Prefix;
            this.MainType = data.MainType;
            this.InsulatingWidth = data.InsulatingWidth.Value;
            this.Tensionbars = data.TB.Value;
            this.Shearbars = data.SB.Value;
            this.CompoundShearBrackets = data.CSB.Value;
            this.Length = data.Length.Value;
            this.Height = data.Height.Value;
            this.ShearbarDiameter = data.QsD.Value;
            this.TensionbarDiameter = data.ZsD.Value;
            // The load range is built from the same clone, after the cover has been added.
            this.m_loadRange = data.GetShortLoadRange1m();
        }

        /// <summary>
        /// Initialisiert eine neue Instanz des <see cref="Hit2Element"/>-Klasse.
        /// </summary>
        /// <param name="values">
        /// Datenelemente des Typenprogramms.
        /// </param>
        /// <param name="concreteCover">
        /// Endbetondeckung.
        /// </param>
        /// <param name="designCode">
        /// Bemessungsnorm.
        /// </param>
        public Hit2Element(PocoPredicateBuilder values, int concreteCover, string designCode)
            : this(values, concreteCover) {
            
            // The base constructor's clone is local to it, so the height with cover is rebuilt
            // from a fresh clone for the name.
            var data = values.Clone();
            this.m_concreteCover = concreteCover;
            data.Height += concreteCover;

            // The name passes the design code and the cover; false is passed through unchanged.
            this.m_name =  data.GetFullElementName(false, concreteCover, designCode);
        }

        /// <summary>
        /// Initialisiert eine neue Instanz des <see cref="Hit2Element"/>-Klasse.
        /// </summary>
        /// <param name="values">
        /// Datenelemente des Typenprogramms.
        /// </param>
        /// <param name="concreteCover">
        /// Endbetondeckung.
        /// </param>
        /// <param name="heightOffset">
        /// Elementüberdeckung.
        /// </param>
        /// <param name="componentThickness">
        /// Konstruktionsdicke.
        /// </param>
        public Hit2Element(PocoPredicateBuilder values, int concreteCover, string heightOffset, int componentThickness)
            :this(values, concreteCover) {
           
            // Only this constructor sets a height offset; in the others it stays empty.
            this.m_heightOffset = heightOffset;

            var data = values.Clone();
            this.m_concreteCover = concreteCover;
            data.Height += concreteCover;

            // m_name is null at this point, so += gives just the formatted text: full name, "-",
            // offset, a space, then thickness.
            this.m_name += string.Format("{0}-{1} {2}",
                                            data.GetFullElementName(false, concreteCover, string.Empty), 
                                            heightOffset, 
                                            componentThickness);
        }

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="Hit2Element"/>-Klasse.
        /// </summary>
        /// <param name="row">
        /// Zeile der HIT 2.0-Tabelle aus einem Datenfenster.
        /// </param>
        /// <param name="lengthFactor">
        /// Fackto, um die Bewehrungsanzahl und Länge anzupassen.
        /// <para>
        /// Beim Zuschnitt der Tafel auf eine exakte Geometrie, verändert sich die Bewehrungsanzahl.
        /// </para>
        /// </param>
        /// <param name="concreteCover">
        /// Endbetondeckung.
        /// </param>
        [Obsolete]
        public Hit2Element(DataRow row, double lengthFactor, int concreteCover)
            : base(row) {

            // Bar counts are rounded up after scaling, for example 7 bars at factor 0.5 give 3.5
            // and become 4.
            this.Tensionbars = (int)Math.Ceiling(this.Tensionbars * lengthFactor);
            this.Shearbars = (int)Math.Ceiling(this.Shearbars * lengthFactor);
            // Length is scaled from the raw column value, not rounded.
            this.Length = (double)row["ElementLength"] * lengthFactor;

            // Matching ignores case. Main types not listed here leave Name and LoadRange null.
            switch (this.MainType.ToLower()) {
                case "dd":
                    // Kennzeichnung der Flachelemente nach PP-TS 009, Pkt. 2.3, S. 4.
                    this.Height += concreteCover;
                    // Two-digit counts are joined without a separator, for example 8 and 6 give
                    // "0806".
                    this.m_name = string.Format("{0}{1} {2}-{3:00}{4:00}-{5:0}-{6:000}-{7:0}-{8:00}",
                                                this.Prefix,
                                                this.InsulatingWidth,
                                                this.MainType,
                                                this.Tensionbars,
                                                this.Shearbars,
                                                (this.Height/ 10d),
                                                (this.Length / 10d),
                                                concreteCover,
                                                this.ShearbarDiameter);
                    // The load range repeats the count pair from the name, for example "0806".
                    this.m_loadRange = string.Format("{0:00}{1:00}", this.Tensionbars, this.Shearbars);
                    break;
                case "md":
                case "mv":
                case "mvx":
                    // Kennzeichnung der Fertigteilromeen nach PP-TS 009, Pkt. 2.3, S. 4.
                    this.Height += concreteCover;
                    this.m_name = string.Format("{0}{1} {2}-{3:00}{4:00}-{5:0}-{6:000}-{7:0}",
                                                this.Prefix,
                                                this.InsulatingWidth,
                                                this.MainType,
                                                this.Tensionbars,
                                                this.CompoundShearBrackets,
                                                (this.Height / 10d),
                                                (this.Length / 10d),
                                                concreteCover,
                                                this.TensionbarDiameter);
                    this.m_loadRange = string.Format("{0:00}{1:00}", this.Tensionbars, this.CompoundShearBrackets);
                    break;
                // These types do not add the cover to Height, but the cover still appears in the
                // name.
                case "zd":
                case "zv":
                case "zdx":
                case "zvx":
                    // Kennzeichnung der Zargenelemente nach PP-TS 009, Pkt. 2.3, S. 4.
                    this.m_name = string.Format("{0}{1} {2}-{3:00}{4:00}-{5:0}-{6:000}-{7:0}-{8:00}",
                                                this.Prefix,
                                                this.InsulatingWidth, 
                                                this.MainType,
                                                this.Shearbars,
                                                this.CompoundShearBrackets,
                                                (this.Height/ 10d),
                                                (this.Length/ 10d),
                                                concreteCover,
                                                this.ShearbarDiameter);
                    this.m_loadRange = string.Format("{0:00}{1:00}",
                                                     this.Shearbars,
                                                     this.CompoundShearBrackets);
                    break;
            }
        }

        /// <summary>
        /// Eindeutige Bezeichnung in der Datenbank.
        /// </summary>
        public string Name { get { return this.m_name; } }

        /// <summary>
        /// Elementdatenblatt.
        /// </summary>
        IHitElement IHitElementWrapper.Contract { get { return this.Contract; } }

        /// <summary>
        /// BZA-Kurzschreibweise der Bewehrungsanzahl für die Lastabfrage.
        /// </summary>
        public string LoadRange { get { return this.m_loadRange; } }

        /// <summary>
        /// Überstand zur Elementhöhe.
        /// </summary>
        public string HeightOffset { get { return this.m_heightOffset; } }

        /// <summary>
        /// Endbetondeckung.
        /// </summary>
        public int ConcreteCover { get { return this.m_concreteCover; } }

        /// <summary>
        /// DTO.
        /// </summary>
        internal IHit2Element Contract { get; set; }
        /// <summary>
        /// Ausgabe der Instanzparameter als String.
        /// </summary>
        public override string ToString() {
            // Every field is followed by the separator, including the last one.
            var separator = ";";
            return Name + separator +
                   MainType + separator +
                   InsulatingWidth + separator +
                   Tensionbars + separator +
                   Shearbars + separator +
                   CompoundShearBrackets + separator +
                   LoadRange + separator +
                   Length + separator +
                   Height + separator +
                   TensionbarDiameter + separator +
                   ShearbarDiameter + separator;
        }
    }
}
