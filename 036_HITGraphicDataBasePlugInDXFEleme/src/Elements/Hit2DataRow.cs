using System.Data;
using SellaVia.Measurement;
using HIT.Contract;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Elements {
    /// <summary>
    /// Bedienelement für eine Zeile in der HIT-2.0-Tabelle.
    /// </summary>
    public class Hit2DataRow {
        /// <summary>
        /// Standardkonstruktor.
        /// </summary>
        protected Hit2DataRow() {
        }

        /// <summary>
        /// Konstruktor.
        /// </summary>
        /// <param name="row">
        /// Datenzeile der HIT-Tabelle.
        /// </param>
        public Hit2DataRow(DataRow row) {
            // Every listed column must exist. Each cast throws on DBNull or on a different stored
            // type.
            this.Prefix = (string)row["ElementPrefix"];
            this.MainType = (string)row["ElementMainType"];
            // The width is stored as a double, truncated to int and then cast, so the enum value
            // must equal that integer.
            this.InsulatingWidth = (EInsulatingWidth)(int)((double)row["InsulatingWidthValue"]); ;
            this.Tensionbars = (int)row["ElementTBCount"];
            this.Shearbars = (int)row["ElementSBCount"];
            this.CompoundShearBrackets = (int)row["ElementCSBCount"];
            this.Length = (double)row["ElementLength"];
            this.Height = (double)row["ElementHeight"];
            // The diameters are read as int columns but stored in double properties.
            this.ShearbarDiameter = (int)row["ElementQsD"];
            this.TensionbarDiameter = (int)row["ElementZsD"];
        }

        /// <summary>
        /// Prefix der Elementbezeichnung.
        /// </summary>
        public string Prefix { get; protected set; }

        /// <summary>
        /// Typenbezeichnung.
        /// </summary>
        public string MainType { get; protected set; }

        /// <summary>
        /// Tafelbreite.
        /// </summary>
        public EInsulatingWidth InsulatingWidth { get; protected set; }

        /// <summary>
        /// Betonstahl Zug.
        /// </summary>
        public int Tensionbars { get; protected set; }

        /// <summary>
        /// Betonstahl Schub.
        /// </summary>
        public int Shearbars { get; protected set; }

        /// <summary>
        /// Zusatzvorrichtung je Element.
        /// </summary>
        public int CompoundShearBrackets { get; protected set; }

        /// <summary>
        /// Elementlänge.
        /// </summary>
        public double Length { get; protected set; }

        /// <summary>
        /// Elementhöhe ohne Endbetondeckung.
        /// </summary>
        public double Height { get; protected set; }

        /// <summary>
        /// Betonstahldurchmesser mit wirksamer statischer Funktion.
        /// <para>
        /// Zug.
        /// </para>
        /// </summary>
        public double TensionbarDiameter { get; protected set; }

        /// <summary>
        /// Betonstahldurchmesser ohne statische Funktion.
        /// <para>
        /// Genutzt zusätzliche konstruktive Zugbewehrung.
        /// </para>
        /// </summary>
        public double ShearbarDiameter { get; protected set; }
    }
}
