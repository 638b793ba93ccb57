/*
 * Data record for one custom element type, stored as a row of TAB_ELEMENTS through LinqToDB
 * mapping attributes and also serializable to XML under the root Hit2Data. Each mapped property
 * becomes a non-null column named after the property. Name is the primary key, so Remove and
 * Update in the LinqToDB repository and the name generation in Hit2DataElementConverter all treat
 * Name as the element's identity. FromDataRow is the reading path of the plain SQLite repository,
 * which fills a DataSet from the same table.
 */
using HIT.Contract;
using LinqToDB.Mapping;
using System;
using System.Data;
using System.Xml.Serialization;

namespace HIT.Data.Custom.Elements
{
    /// <summary>
    /// Serializable allows binary serialization; Table and XmlRoot only name the database table and
    /// the XML root element.
    /// </summary>
    [Serializable]
    [Table("TAB_ELEMENTS")]
    [XmlRoot("Hit2Data")]
    public class Hit2DataElement : IHit2DataElement
    {
        /// <summary>
        /// XmlSerializer needs a public parameterless constructor, and FromDataRow and the
        /// converter create instances through it.
        /// </summary>
        public Hit2DataElement()
        {
            
        }

        /// <summary>
        /// 2020-01-26 Brauche man nicht im Custom Bereich.
        /// </summary>
        string IHit2DataElement.Prefix => string.Empty;

        /// <summary>
        /// Hauptuertype
        /// </summary>
                [Column()]
        [NotNull]
        public string MainType { get; set; }

        /// <summary>
        /// Randdämmschichtdicke
        /// </summary>
                [Column()]
        [NotNull]
        public EInsulatingWidth InsulatingWidth { get; set; }

        /// <summary>
        /// Länge
        /// </summary>
                [Column()]
        [NotNull]
        public double Length { get; set; }

        /// <summary>
        /// Anzahl der Zugstäbe
        /// </summary>
                [Column()]
        [NotNull]
        public int Tensionbars { get; set; }

        /// <summary>
        /// Anzahl der Wendeln
        /// </summary>
                [Column()]
        [NotNull]
        public int Shearbars { get; set; }

        /// <summary>
        /// Anzahl der Querkraftbügel
        /// </summary>
                [Column()]
        [NotNull]
        public int CompoundShearBrackets { get; set; }

        /// <summary>
        /// Durchmesser der Zugstäbe
        /// </summary>
                [Column()]
        [NotNull]
        public double TensionbarDiameter { get; set; }

        /// <summary>
        /// Durchmesser der Wendeln
        /// </summary>
                [Column()]
        [NotNull]
        public double ShearbarDiameter { get; set; }

        /// <summary>
        /// Höhe
        /// </summary>
                [Column()]
        [NotNull]
        public double Height { get; set; }


        /// <summary>
        /// Betondeckung
        /// </summary>
                [Column()]
        [NotNull]
        public double ConcreteCover { get; set; }

        /// <summary>
        /// Betonfestigkeitsklasse
        /// </summary>
                [Column()]
        [NotNull]
        public string Concrete { get; set; }


        /// <summary>
        /// m1
        /// </summary>
                [Column()]
        [NotNull]
        public double M1 { get; set; }

        /// <summary>
        /// m2
        /// </summary>
                [Column()]
        [NotNull]
        public double M2 { get; set; }

        /// <summary>
        /// v1
        /// </summary>
                [Column()]
        [NotNull]
        public double V1 { get; set; }

        /// <summary>
        /// v2
        /// </summary>
                [Column()]
        [NotNull]
        public double V2 { get; set; }

        /// <summary>
        /// Name des Uertypelements
        /// </summary>
        [PrimaryKey]
        [NotNull]
        public string Name { get; set; }

        /// <summary>
        /// Reads each column by name with direct casts, so the row must contain every listed column
        /// with a non-null value of exactly the cast type. A missing column throws
        /// ArgumentException, and a DBNull or differently typed value throws InvalidCastException.
        /// </summary>
        public static Hit2DataElement FromDataRow(System.Data.DataRow row)
        {
            // Unboxing is exact: a boxed Int64 cannot be cast to Int32, so integer columns must
            // come back as Int32. InsulatingWidth is unboxed as Int32 and then converted to the
            // enum, so a stored 2 becomes (EInsulatingWidth)2 whether or not that value has a
            // name.
            return new Hit2DataElement()
            {
                Name = (string)row["Name"],
                MainType = (string)row["MainType"],
                InsulatingWidth = (EInsulatingWidth)(Int32)row["InsulatingWidth"],
                Tensionbars = (Int32)row["Tensionbars"],
                Shearbars = (Int32)row["Shearbars"],
                CompoundShearBrackets = (Int32)row["CompoundShearBrackets"],
                Length = (Double)row["Length"],
                Height = (Double)row["Height"],
                TensionbarDiameter = (Double)row["TensionbarDiameter"],
                ShearbarDiameter = (Double)row["ShearbarDiameter"],
                M1 = (Double)row["M1"],
                M2 = (Double)row["M2"],
                V1 = (Double)row["V1"],
                V2 = (Double)row["V2"],
                ConcreteCover = (Double)row["ConcreteCover"],
                Concrete = (string)row["Concrete"]
            };
        }
    }
}
