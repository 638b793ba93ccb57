using System; 
using System.Collections.Generic; 
using System.Linq; 
 
namespace HIT.Data.Elements.Factories { 
    using Contract; 
 
    /// <summary>
    /// This is a fixed price table. Keys have the form "HIT-{insulation width} {main type}", and a
    /// missing combination prices as 0 rather than throwing.
    /// </summary>
    public class ElementPartsPrices { 
        #region Fields 
 
        private IDictionary<string, double> _tensionBarPrices = new Dictionary<string, double>( ); 
        private IDictionary<string, double> _csbPrices = new Dictionary<string, double>( ); 
        private IDictionary<string, double> _sbPrices6 = new Dictionary<string, double>( ); 
        private IDictionary<string, double> _sbPrices8 = new Dictionary<string, double>( ); 
        private IDictionary<string, double> _sbPrices10 = new Dictionary<string, double>( ); 
        private IDictionary<string, double> _sbPrices12 = new Dictionary<string, double>( ); 
        private IDictionary<string, double> _baseElementPrices100 = new Dictionary<string, double>( ); 
        private IDictionary<string, double> _baseElementPrices50 = new Dictionary<string, double>( ); 
        private IDictionary<string, double> _baseElementPrices33 = new Dictionary<string, double>( ); 
        private IDictionary<string, double> _baseElementPrices25 = new Dictionary<string, double>( ); 
        /// <summary>
        /// This prefix forms the first part of every lookup key and must match the literals stored
        /// in the tables below.
        /// </summary>
        private string _prefix = "HIT"; 
 
        #endregion Fields 
 
        #region Instance Management 
 
        /// <summary> 
        /// Erstellt eine neue Instanz der <see cref="ElementPartsPrices"/>-Klasse. 
        /// </summary> 
        public ElementPartsPrices( ) { 
            // Each Set method uses Add, so calling one twice would throw on duplicate keys. That
            // is why each runs exactly once, here.
            SetTensionBarPrices( ); 
            SetCSBPrices( ); 
            SetSBPrices6( ); 
            SetSBPrices8( ); 
            SetSBPrices10( ); 
            SetSBPrices12( ); 
            SetBaseElementPrices100( ); 
            SetBaseElementPrices50( ); 
            SetBaseElementPrices33( ); 
            SetBaseElementPrices25( ); 
        } 
 
        #endregion Instance Management 
 
        #region Set-Methoden 
         
        /// <summary> 
        /// Setter für die Preistabelle der Grundelemente. 
        /// </summary> 
        private void SetBaseElementPrices25( ) { 
            // This table is the one selected for element length 250. The number in the field name
            // is the length divided by ten.
            _baseElementPrices25.Add( "HIT-HP MVX", 14.23 ); 
            _baseElementPrices25.Add( "HIT-HP MVX-OU/OD", 14.87 ); 
            _baseElementPrices25.Add( "HIT-HP ZVX", 11.34 ); 
            _baseElementPrices25.Add( "HIT-HP ZDX", 10.63 ); 
            _baseElementPrices25.Add( "HIT-HP DD", 14.12 ); 
            _baseElementPrices25.Add( "HIT-SP MVX", 17.09 ); 
            _baseElementPrices25.Add( "HIT-SP MVX-OU/OD", 17.7 ); 
            _baseElementPrices25.Add( "HIT-SP ZVX", 13.43 ); 
            _baseElementPrices25.Add( "HIT-SP ZDX", 12.6 ); 
            _baseElementPrices25.Add( "HIT-SP DD", 16.55 ); 
        } 
         
        /// <summary> 
        /// Setter für die Preistabelle der Grundelemente. 
        /// </summary> 
        private void SetBaseElementPrices33( ) { 
            // This table is used for length 333 and holds only ZVX and ZDX. Every other type at
            // this length prices as 0.
            _baseElementPrices33.Add( "HIT-HP ZVX", 13.39 ); 
            _baseElementPrices33.Add( "HIT-HP ZDX", 12.51 ); 
            _baseElementPrices33.Add( "HIT-SP ZVX", 16.13 ); 
            _baseElementPrices33.Add( "HIT-SP ZDX", 15.08 ); 
        } 
         
        /// <summary> 
        /// Setter für die Preistabelle der Grundelemente. 
        /// </summary> 
        private void SetBaseElementPrices50( ) { 
            // This table is used for length 500.
            _baseElementPrices50.Add( "HIT-HP MVX", 20.15 ); 
            _baseElementPrices50.Add( "HIT-HP MVX-OU/OD", 20.50 ); 
            _baseElementPrices50.Add( "HIT-HP ZVX", 16.50 ); 
            _baseElementPrices50.Add( "HIT-HP ZDX", 15.81 ); 
            _baseElementPrices50.Add( "HIT-HP DD", 18.84 ); 
            _baseElementPrices50.Add( "HIT-HP MVXL", 22.26 ); 
            _baseElementPrices50.Add( "HIT-SP MVX", 25.33 ); 
            _baseElementPrices50.Add( "HIT-SP MVX-OU/OD", 25.64 ); 
            _baseElementPrices50.Add( "HIT-SP ZVX", 20.36 ); 
            _baseElementPrices50.Add( "HIT-SP ZDX", 19.43 ); 
            _baseElementPrices50.Add( "HIT-SP DD", 22.98 ); 
            _baseElementPrices50.Add( "HIT-SP MVXL", 24.79 ); 
        } 
         
        /// <summary> 
        /// Setter für die Preistabelle der Grundelemente. 
        /// </summary> 
        private void SetBaseElementPrices100( ) { 
            // This table is used for length 1000.
            _baseElementPrices100.Add( "HIT-HP MVX", 28.87 ); 
            _baseElementPrices100.Add( "HIT-HP MVX-OU/OD", 28.89 ); 
            _baseElementPrices100.Add( "HIT-HP ZVX", 24.74 ); 
            _baseElementPrices100.Add( "HIT-HP ZDX", 23.31 ); 
            _baseElementPrices100.Add( "HIT-HP DD", 26.43 ); 
            _baseElementPrices100.Add( "HIT-HP DVL", 29.71 ); 
            _baseElementPrices100.Add( "HIT-HP DDL", 30.61 ); 
            _baseElementPrices100.Add( "HIT-HP MVXL", 31.74 ); 
            _baseElementPrices100.Add( "HIT-SP MVX", 38.58 ); 
            _baseElementPrices100.Add( "HIT-SP MVX-OU/OD", 38.44 ); 
            _baseElementPrices100.Add( "HIT-SP ZVX", 31.96 ); 
            _baseElementPrices100.Add( "HIT-SP ZDX", 30.08 ); 
            _baseElementPrices100.Add( "HIT-SP DD", 33.99 ); 
            _baseElementPrices100.Add( "HIT-SP MVXL", 35.89 ); 
        } 
 
        /// <summary> 
        ///     Setter für die Preistabelle der Reifen. 
        /// </summary> 
        private void SetSBPrices12( ) { 
            // This table gives shear bar prices for a 12 mm diameter, keyed like the base tables.
            _sbPrices12.Add( "HIT-HP ZVX", 6.6 ); 
            _sbPrices12.Add( "HIT-HP ZDX", 6.3 ); 
            _sbPrices12.Add( "HIT-HP DD", 8.63 ); 
            _sbPrices12.Add( "HIT-HP DVL", 7.21 ); 
            _sbPrices12.Add( "HIT-HP DDL", 7.21 ); 
            _sbPrices12.Add( "HIT-HP MVXL", 8.6 ); 
            _sbPrices12.Add( "HIT-SP ZVX", 7.01 ); 
            _sbPrices12.Add( "HIT-SP ZDX", 6.7 ); 
            _sbPrices12.Add( "HIT-SP DD", 9.1 ); 
            _sbPrices12.Add( "HIT-SP MVXL", 8.63 ); 
        } 
 
        /// <summary> 
        ///     Setter für die Preistabelle der Reifen. 
        /// </summary> 
        private void SetSBPrices10( ) { 
            _sbPrices10.Add( "HIT-HP ZVX", 4.67 ); 
            _sbPrices10.Add( "HIT-HP ZDX", 4.46 ); 
            _sbPrices10.Add( "HIT-HP DD", 6.25 ); 
            _sbPrices10.Add( "HIT-HP DVL", 5.26 ); 
            _sbPrices10.Add( "HIT-HP DDL", 5.26 ); 
            _sbPrices10.Add( "HIT-HP MVXL", 5.88 ); 
            _sbPrices10.Add( "HIT-SP ZVX", 4.77 ); 
            _sbPrices10.Add( "HIT-SP ZDX", 4.55 ); 
            _sbPrices10.Add( "HIT-SP DD", 6.41 ); 
            _sbPrices10.Add( "HIT-SP MVXL", 5.76 ); 
        } 
 
        /// <summary> 
        ///     Setter für die Preistabelle der Reifen. 
        /// </summary> 
        private void SetSBPrices8( ) { 
            _sbPrices8.Add( "HIT-HP ZVX", 3.19 ); 
            _sbPrices8.Add( "HIT-HP ZDX", 3.05 ); 
            _sbPrices8.Add( "HIT-HP DD", 4.49 ); 
            _sbPrices8.Add( "HIT-HP DVL", 3.8 ); 
            _sbPrices8.Add( "HIT-HP DDL", 3.81 ); 
 
            _sbPrices8.Add( "HIT-SP ZVX", 3.27 ); 
            _sbPrices8.Add( "HIT-SP ZDX", 3.14 ); 
            _sbPrices8.Add( "HIT-SP DD", 4.53 ); 
        } 
 
        /// <summary> 
        ///     Setter für die Preistabelle der Reifen. 
        /// </summary> 
        private void SetSBPrices6( ) { 
            // Only ZVX, ZDX and DD have a 6 mm price. Any other type returns 0.
            _sbPrices6.Add( "HIT-HP ZVX", 1.81 ); 
            _sbPrices6.Add( "HIT-HP ZDX", 1.7 ); 
            _sbPrices6.Add( "HIT-HP DD", 2.94 ); 
 
            _sbPrices6.Add( "HIT-SP ZVX", 1.86 ); 
            _sbPrices6.Add( "HIT-SP ZDX", 1.74 ); 
            _sbPrices6.Add( "HIT-SP DD", 3.2 ); 
        } 
 
        /// <summary> 
        ///     Setter für die Preistabelle der verbundenen Schubreifen. 
        /// </summary> 
        private void SetCSBPrices( ) { 
            _csbPrices.Add( "HIT-HP MVX", 3.64 ); 
            _csbPrices.Add( "HIT-HP MVX-OU/OD", 3.59 ); 
            _csbPrices.Add( "HIT-HP ZVX", 3.1 ); 
            _csbPrices.Add( "HIT-HP ZDX", 2.93 ); 
            _csbPrices.Add( "HIT-HP MVXL", 3.28 ); 
 
            _csbPrices.Add( "HIT-SP MVX", 4.83 ); 
            _csbPrices.Add( "HIT-SP MVX-OU/OD", 4.8 ); 
            _csbPrices.Add( "HIT-SP ZVX", 4.13 ); 
            _csbPrices.Add( "HIT-SP ZDX", 3.9 ); 
            _csbPrices.Add( "HIT-SP MVXL", 5.7 ); 
        } 
 
        /// <summary> 
        ///     Setter für die Preistabelle der Zugstäbe. 
        /// </summary> 
        private void SetTensionBarPrices( ) { 
            _tensionBarPrices.Add( "HIT-HP MVX", 4.09 ); 
            _tensionBarPrices.Add( "HIT-HP MVX-OU/OD", 5.40 ); 
            _tensionBarPrices.Add( "HIT-HP DD", 4.05 ); 
            _tensionBarPrices.Add( "HIT-HP DVL", 7.47 ); 
            _tensionBarPrices.Add( "HIT-HP DDL", 7.52 ); 
            _tensionBarPrices.Add( "HIT-HP MVXL", 4.54 ); 
 
            _tensionBarPrices.Add( "HIT-SP MVX", 4.67 ); 
            _tensionBarPrices.Add( "HIT-SP MVX-OU/OD", 5.40 ); 
            _tensionBarPrices.Add( "HIT-SP DD", 4.63 ); 
            _tensionBarPrices.Add( "HIT-SP MVXL", 4.81 ); 
        } 
 
        #endregion Set-Methoden 
 
        #region Get-Methoden 
         
        /// <summary> 
        /// Ruft ein <see cref="IDictionary{TKey,TValue}"/>-Interface ab, das alle standardisierten Zugstäbe und deren jeweiligen 
        /// Preise beinhaltet. 
        /// </summary> 
        /// 
        /// <value> 
        /// Das standardisierte <see cref="IDictionary{TKey,TValue}"/>-Interface. 
        /// </value> 
        public IDictionary<string, double> TensionBars { get { return _tensionBarPrices; } } 
 
        #region Methods 
 
        /// <summary>
        /// The enum is formatted by its name. For example, insulation width HP with main type "MVX"
        /// gives the key "HIT-HP MVX". An unknown key returns 0.
        /// </summary>
        private double TryGet(IDictionary<string, double> dict, EInsulatingWidth insulatingWidth, string mainType) { 
            var key = String.Format( "{0}-{1} {2}", _prefix, insulatingWidth, mainType ); 
            if (dict.Keys.Contains( key )) return dict[key]; 
            return 0d; 
        } 
 
        #endregion Methods 
         
        /// <summary> 
        /// Ruft den Preis des Zugstabs des Typs ab, der in den angegebenen Parametern bestimmt wurde. 
        /// </summary> 
        /// 
        /// <param name="insulatingWidth"> 
        /// Die Dämmstärke. 
        /// </param> 
        /// <param name="mainType"> 
        /// Der Haupttyp des Elements. 
        /// </param> 
        /// 
        /// <returns> 
        /// Der letztlich ermittelte Preis entweder als Wert oder 0. 
        /// </returns> 
        public double GetTensionBarPrice(EInsulatingWidth insulatingWidth, string mainType) { 
            return TryGet( _tensionBarPrices, insulatingWidth, mainType ); 
        } 
 
        /// <summary> 
        /// Ruft den Preis des verbindenden Schubreifenteils des Typs ab, der in den angegebenen Parametern bestimmt wurde. 
        /// </summary> 
        /// 
        /// <param name="insulatingWidth"> 
        /// Die Dämmstärke. 
        /// </param> 
        /// <param name="mainType"> 
        /// Der Haupttyp des Elements. 
        /// </param> 
        /// 
        /// <returns> 
        /// Der letztlich ermittelte Preis entweder als Wert oder 0. 
        /// </returns> 
        public double GetCSBPrice(EInsulatingWidth insulatingWidth, string mainType) { 
            return TryGet( _csbPrices, insulatingWidth, mainType ); 
        } 
 
        /// <summary> 
        /// Ruft den Preis des Schubreifenteils des Typs ab, der in den angegebenen Parametern bestimmt wurde. 
        /// </summary> 
        /// 
        /// <param name="insulatingWidth"> 
        /// Die Dämmstärke. 
        /// </param> 
        /// <param name="mainType"> 
        /// Der Haupttyp des Elements. 
        /// </param> 
        /// <param name="diameter"> 
        /// Der Durchmesser des Schubreifenteils. 
        /// </param> 
        /// 
        /// <returns> 
        /// Der letztlich ermittelte Preis entweder als Wert oder 0. 
        /// </returns> 
        public double GetShearBarPrice(EInsulatingWidth insulatingWidth, string mainType, double diameter) { 
            // The diameter must be exactly 6, 8, 10 or 12. Any other value, such as 7.9, returns
            // 0.
            double result = 0; 
            if (diameter == 6) 
                result = TryGet( _sbPrices6, insulatingWidth, mainType ); 
            else if (diameter == 8) 
                result = TryGet( _sbPrices8, insulatingWidth, mainType ); 
            else if (diameter == 10) 
                result = TryGet( _sbPrices10, insulatingWidth, mainType ); 
            else if (diameter == 12) 
                result = TryGet( _sbPrices12, insulatingWidth, mainType ); 
 
            return result; 
        } 
 
        /// <summary> 
        /// Ruft den Preis des Elements des Typs ab, der in den angegebenen Parametern bestimmt wurde. 
        /// </summary> 
        /// 
        /// <param name="insulatingWidth"> 
        /// Die Dämmstärke. 
        /// </param> 
        /// <param name="mainType"> 
        /// Der Haupttyp des Elements. 
        /// </param> 
        /// <param name="length"> 
        /// Die Elementlänge. 
        /// </param> 
        /// 
        /// <returns> 
        /// Der letztlich ermittelte Preis entweder als Wert oder 0. 
        /// </returns> 
        public double GetBaseElementPrice(EInsulatingWidth insulatingWidth, string mainType, double length) { 
            double result = 0; 
            string key = String.Format( "{0}-{1} {2}", _prefix, insulatingWidth, mainType ); 
            // Only the exact lengths 250, 333, 500 and 1000 have prices. Any other length, or a
            // type missing from the chosen table, yields 0.
            if (length == 250) 
                result = _baseElementPrices25.Keys.Contains( key ) ? _baseElementPrices25[key] : 0; 
            else if (length == 333) 
                result = _baseElementPrices33.Keys.Contains( key ) ? _baseElementPrices33[key] : 0; 
            else if (length == 500) 
                result = _baseElementPrices50.Keys.Contains( key ) ? _baseElementPrices50[key] : 0; 
            else if (length == 1000) 
                result = _baseElementPrices100.Keys.Contains( key ) ? _baseElementPrices100[key] : 0; 
 
            return result; 
        } 
 
        #endregion Get-Methoden 
    } 
} 
