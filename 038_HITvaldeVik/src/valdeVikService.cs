/*
 * Drives one calculation run from an XML exchange file named on the command line, filling the
 * HitPosition shown in the view from an optional .hit file and from the exchange file's input
 * section, then writing results back into that same file. Init must run first: it loads the
 * exchange document into xDoc and derives the paths, the culture, the version and the UUID digit
 * sum that the later steps use. Load then fills the model, Calculation blocks until the
 * calculation service is idle, Print exports pages, and Save writes the .hit file in HIT mode and
 * always appends a results block to the exchange file. The fields xDoc, position and
 * applicationService are the state shared across these calls.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Linq;
using SellaVia.Common;
using HIT.Contract;
using HIT.Project;
using HIT.Services;
using SellaVia.Services;
using SellaVia.Measurement;

namespace HIT.valdeVik
{
    /// <summary>
    /// Service with an Init, Load, Calculation, Print and Save lifecycle; each step relies on
    /// fields set by the steps before it.
    /// </summary>
    internal class valdeVikService : ImbAECService, IService
    {
        #region fields
        /// <summary>
        /// Set by OnApplicationServiceLoadFinished and set again in Load from
        /// ApplicationServices.GetInstance(), so Calculation, Print and Save use whatever instance
        /// Load obtained.
        /// </summary>
        private HIT.Contract.IApplicationService applicationService;
        /// <summary>
        /// Model being edited; Load replaces it with a clone that the view also holds, so Save
        /// writes the same object the view shows.
        /// </summary>
        private HitPosition position;
        private IViewController viewController;
        private EProgramMode programMode;
        /// <summary>
        /// Exchange document loaded in Init; LoadmbAEC reads its input section, and SavembAEC
        /// appends to it and saves it back to TmpFileName.
        /// </summary>
        private XDocument xDoc;
        /// <summary>
        /// Built in Init as InputPath + "\" + InputFilename + ".hit" and read only by LoadHIT.
        /// </summary>
        private String hitFileName = string.Empty;
        #endregion

        #region ctor
        public valdeVikService()
        {
        }
        #endregion

        #region properties
        /// <summary>
        /// Defaults to "2017" and keeps that value when Init finds no Version tag or finds an empty
        /// one.
        /// </summary>
        public string Version { get; private set; } = "2017";
        #endregion

        #region methods

        public string Name
        {
            // Reports the runtime type name, so a derived class would report its own name.
            get { return this.GetType().Name; }
        }

        public CultureInfo Culture { get; private set; }

        /// <summary>
        /// The following path and name properties are set only in Init from the exchange file's
        /// Allgemein section and are empty until Init runs.
        /// </summary>
        public string TmpFileName
        {
            get;
            private set;
        }
        public string InputPath
        {
            get;
            private set;
        }
        public string TmpOutputPath
        {
            get;
            private set;
        }
        public string OutputPrefix
        {
            get;
            private set;
        }
        public string InputFilename
        {
            get;
            private set;
        }

        /// <summary>
        /// Sum of the decimal digits in the process UUID, computed in Init and written back in
        /// place of the UUID text by SavembAEC.
        /// </summary>
        private int uuidDigitSum;

        /// <summary>
        /// Stores the sender; Load later overwrites this reference with the global application
        /// service instance.
        /// </summary>
        public void OnApplicationServiceLoadFinished(HIT.Contract.IApplicationService sender)
        {
            this.applicationService = sender;

        }

        /// <summary>
        /// Holds no unmanaged resources, so there is nothing to release.
        /// </summary>
        public void Dispose()
        {
        }

        public void Init(string[] args)
        {
            programMode = ProgramProperties.ProgramMode;
            // The file name position depends on the first argument: when it contains "VALDEVIK"
            // (case-insensitive) the exchange file is args[2], otherwise args[1]. Too few
            // arguments throw IndexOutOfRangeException.
            if (args[0].ToUpper().Contains("VALDEVIK"))
                TmpFileName = args[2];
            else
                TmpFileName = args[1];

            // Throws if the file is missing or is not well-formed XML, so no later step can run
            // without a valid exchange document.
            xDoc = XDocument.Load(TmpFileName);

            // Returns the text of the first element with this name found anywhere under an
            // Allgemein element, or an empty string when there is none; Value joins the text of
            // all nested nodes.
            Func<string, string> GetXmlValue = (tagName) => {
                string value = string.Empty;
                foreach (var simpleItem in xDoc.Descendants("Allgemein").Descendants(tagName))
                {
                    value = simpleItem.Value;
                    break;
                }
                return value;
            };

            // Trim is safe here because a missing tag yields an empty string rather than null.
            TmpOutputPath = GetXmlValue("m_strAusgabePfad").Trim();
            OutputPrefix = GetXmlValue("m_strAusgabePrefix").Trim();
            InputPath = GetXmlValue("m_strEingabePfad").Trim();
            InputFilename = GetXmlValue("m_strEingabeDateiname").Trim();
            // Joins with a literal backslash; an empty InputPath gives a rooted name such as
            // "\Pos1.hit".
            hitFileName = String.Format(@"{0}\{1}.hit", InputPath, InputFilename);
            // Only the exact untrimmed text "0" selects German; any other value, a missing tag
            // included, gives en-GB.
            if (GetXmlValue("m_nSprache") == "0")
            {
                Culture = new CultureInfo("de-DE");
            }
            else
            {
                Culture = new CultureInfo("en-GB");
            }

            // The Version tag is looked up inside the Allgemein section like the other settings.
            Version = GetXmlValue("Version");
            if (string.IsNullOrEmpty(Version))
                Version = "2017";
            // The thread culture is switched only in valdeVik mode. In other modes Culture is
            // stored but not applied here.
            if (programMode == EProgramMode.valdeVik)
            {
                System.Threading.Thread.CurrentThread.CurrentCulture = Culture;
                System.Threading.Thread.CurrentThread.CurrentUICulture = Culture;
            }
            // Needs the document loaded above; a missing UUID gives an empty string and a sum of
            // 0.
            uuidDigitSum = UUIDDigitSum(GetXmlValue("m_strProzessUUID"));
        }

        /// <summary>
        /// Requires Init to have loaded xDoc and built hitFileName; reads the .hit file first so
        /// that values from the exchange file overwrite it.
        /// </summary>
        public void Load()
        {
            applicationService = ApplicationServices.GetInstance();
            viewController = applicationService.GetService<IViewController>();

            // The as cast leaves position null if the view's model is not a HitPosition.
            position = viewController.Model as HitPosition;
            // Disables the view while the model is being changed and enables it again once the
            // clone is in place.
            viewController.Enabled = false;

            // Number parsing below uses the current culture, so it is switched to the invariant
            // culture for the load and restored afterwards.
            System.Globalization.CultureInfo oldCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
            // An empty name gives the invariant culture, so decimals in the exchange and .hit
            // files are read with a dot separator, whatever language Init chose.
            System.Threading.Thread.CurrentThread.CurrentCulture = new CultureInfo("");

            LoadHIT();
            LoadmbAEC();

            //reset to old culture
            System.Threading.Thread.CurrentThread.CurrentCulture = oldCulture;

            // The view gets the cloned object, and position is pointed at that same clone, so
            // later edits and Save work on one instance.
            position = position.Clone() as HitPosition;
            viewController.Model = position;
            viewController.Enabled = true;
            // Redraws the view so it shows the newly assigned model.
            viewController.Refresh();
        }

        /// <summary>
        /// Blocks the calling thread in a busy loop until the calculation service reports it is no
        /// longer busy; Save reads its Status afterwards.
        /// </summary>
        public void Calculation()
        {
            ICalculation calculationService = applicationService.GetService<ICalculation>();
            calculationService.Start();
            do
            {
            }
            while (calculationService.IsBusy);
        }

        public void Print()
        {
            // If no printing service is registered, nothing is printed and no error is raised.
            IPrinting printingService = applicationService.GetService(typeof(IPrinting)) as IPrinting;
            if (printingService != null)
            {
                // Writes the analysis pages as EMF into the output folder, using the prefix from
                // the exchange file.
                printingService.PrintEmf(EPrintSubject.Analysis, this.TmpOutputPath, this.OutputPrefix);
            }
        }

        /// <summary>
        /// The .hit file is written only in HIT mode, while the results block is appended to the
        /// exchange file in every mode.
        /// </summary>
        public void Save()
        {
            if (programMode == EProgramMode.HIT)
            {
                SaveHIT();
            }
            SavembAEC();
        }

        #region helper

        /// <summary>
        /// Fills position from the first calculation stored in an existing .hit file; a missing
        /// file, an empty document or an empty list leaves the model unchanged.
        /// </summary>
        private void LoadHIT()
        {
            if (!File.Exists(hitFileName))
                return;

            var doc = new XmlDocument();
            doc.Load(hitFileName);
            if (doc.OuterXml.Length == 0)
                return;
            // Looks only for a direct child of the document element, not for deeper descendants.
            XmlNode node = doc.DocumentElement.SelectSingleNode("CALCULATION_LIST");
            if (node == null || node.ChildNodes.Count == 0)
                return;
            // Only the first child is applied, so any further calculations in the list are
            // ignored.
            node = node.ChildNodes[0];
            position.SetXMLValues(node);
        }

        /// <summary>
        /// Copies design code, concrete grades, insulation type, geometry and loads from the
        /// exchange file's Eingabe section into position, picking fields by geometry case.
        /// </summary>
        private void LoadmbAEC()
        {
            // Finds Eingabe, then the section, then the value at any depth; the first match wins
            // and its text is trimmed, and a missing value gives an empty string.
            Func<string, string, string> GetXmlValue = (subName, valueName) =>
            {
                string value = string.Empty;
                foreach (var simpleItem in xDoc.Descendants("Eingabe").Descendants(subName).Descendants(valueName))
                {
                    value = simpleItem.Value;
                    break;
                }
                return value.Trim();
            };

            // Empty or non-numeric text gives 0 instead of an exception.
            Func<string, int> intParse = (valueString) =>
            {
                int value;
                if (int.TryParse(valueString, out value))
                {
                    return value;
                }
                else
                    return 0;
            };

            // Parses with the thread culture, which Load has set to invariant; text that cannot be
            // parsed gives 0.
            Func<string, double> doubleParse = (valueString) =>
            {
                double value;
                if (double.TryParse(valueString, out value))
                {
                    return value;
                }
                else
                    return 0;
            };

            // A direct cast, so it throws if the registered design code service is not a
            // HITDesignCode.
            HITDesignCode dcs = (HITDesignCode)applicationService.GetService(typeof(IDesignCodeService));
            // The design code is fixed here and is not read from the exchange file.
            position.GeneralStatements.DesignCode = "DIN 1045-1 HIT2";
            dcs.SetCodeAsString(position.GeneralStatements.DesignCode);
            // Strips "aiFall" from the position type, for example "aiFall1_1" becomes "Case1_1"; a
            // missing tag gives just "Case", which reaches the default branch below.
            position.Geometry.GeometryCase = "Case" + GetXmlValue("DefSystem", "PosTyp").Replace("aiFall", "");
            // Turns the enum-style name into a grade name, for example "aiC30_37" becomes
            // "C30/37"; First throws if the design code is not available, while an unmatched grade
            // gives null.
            position.GeneralStatements.Concrete = dcs.AvailableCodes.Where(dc => dc.ID == position.GeneralStatements.DesignCode).OfType<DesignCode>().First().Concrete.Where(c => c.Name == GetXmlValue("DefMatQS", "C_Normalbeton_Balkon").Replace("ai", "").Replace('_', '/')).FirstOrDefault();
            // Slab concrete uses the same lookup with the C_Normalbeton value instead of the
            // balcony value.
            position.GeneralStatements.ConcreteSlab = dcs.AvailableCodes.Where(dc => dc.ID == position.GeneralStatements.DesignCode).OfType<DesignCode>().First().Concrete.Where(c => c.Name == GetXmlValue("DefMatQS", "C_Normalbeton").Replace("ai", "").Replace('_', '/')).FirstOrDefault();

            // An element thickness of 120 (within 0.001) selects SP; any other value, including 0
            // from a missing or unparsable tag, selects HP.
            if (Math.Abs(doubleParse(GetXmlValue("DefMatQS", "HITElementdicke")) - 120.0) < 0.001)
            {
                position.GeneralStatements.InsulatingWidth = EInsulatingWidth.SP;
            }
            else
            {
                position.GeneralStatements.InsulatingWidth = EInsulatingWidth.HP;
            }
           
            // Each case fills its own geometry and load components; an unknown case leaves both
            // unchanged.
            switch (position.Geometry.GeometryCase)
            {
                // Slab thickness and element thickness are given in cm, as is c_nom on the case
                // geometry.
                case "Case1_1":
                    var hitGeometry11 = position.Geometry.GetComponentObject<hHitGeometry>();
                    hitGeometry11.set_h(Linear.cm, doubleParse(GetXmlValue("DefMatQS", "Plattendicke")));
                    hitGeometry11[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "HITElementstaerke"));

                    var case1_1Geometry = position.Geometry.GetComponentObject<Case1Dot1SlabGeometrie>();
                    case1_1Geometry[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "c_nom"));
                    // Element count is parsed as an integer, so text such as "2.0" gives 0.
                    case1_1Geometry.Count = intParse(GetXmlValue("DefSystem", "AnzahlDerElemente"));

                    // Cases 1_1 and 1_2 take maximum and minimum moment and shear force as line
                    // values.
                    var case1_1Load = position.Loads.GetComponent<LoadsMassVAndVasM>() as LoadsMassVAndVasM;
                    case1_1Load[LineMoment.kNm_m] = doubleParse(GetXmlValue("DefBelastung", "MomentMax"));
                    case1_1Load.set_minM(LineMoment.kNm_m, doubleParse(GetXmlValue("DefBelastung", "MomentMin")));
                    case1_1Load.set_maxV(Lineload.kN_m, doubleParse(GetXmlValue("DefBelastung", "QuerkraftMax")));
                    case1_1Load.set_minV(Lineload.kN_m, doubleParse(GetXmlValue("DefBelastung", "QuerkraftMin")));
                    break;
                case "Case1_2":
                    var hitGeometry12 = position.Geometry.GetComponentObject<hHitGeometry>();
                    hitGeometry12.set_h(Linear.cm, doubleParse(GetXmlValue("DefMatQS", "Plattendicke")));
                    hitGeometry12[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "HITElementstaerke"));

                    var case1_2Geometry = position.Geometry.GetComponentObject<Case1Dot2SlabGeometrie>();
                    // Slab width is read in metres, while cover c_nom is set through the base
                    // class indexer in cm.
                    case1_2Geometry[Linear.m] = doubleParse(GetXmlValue("DefSystem", "Plattenbreite"));
                    ((CaseSlabGeomerie)case1_2Geometry)[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "c_nom"));

                    var case1_2Load = position.Loads.GetComponent<LoadsMassVAndVasM>() as LoadsMassVAndVasM;
                    case1_2Load[LineMoment.kNm_m] = doubleParse(GetXmlValue("DefBelastung", "MomentMax"));
                    case1_2Load.set_minM(LineMoment.kNm_m, doubleParse(GetXmlValue("DefBelastung", "MomentMin")));
                    case1_2Load.set_maxV(Lineload.kN_m, doubleParse(GetXmlValue("DefBelastung", "QuerkraftMax")));
                    case1_2Load.set_minV(Lineload.kN_m, doubleParse(GetXmlValue("DefBelastung", "QuerkraftMin")));
                    break;
                // Cases 2 to 6 read width and length in metres and take distributed loads in
                // kN/m².
                case "Case2":
                    var case2Geometry = position.Geometry.GetComponentObject<Case2SlabGeometrie>();
                    case2Geometry[Linear.m] = doubleParse(GetXmlValue("DefSystem", "Plattenbreite"));
                    case2Geometry.set_L(Linear.m, doubleParse(GetXmlValue("DefSystem", "Plattenbereichslaenge")));
                    ((CaseSlabGeomerie)case2Geometry)[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "c_nom"));

                    var case2GeometryHit = position.Geometry.GetComponentObject<hHitGeometry>();
                    case2GeometryHit.set_h(Linear.cm, doubleParse(GetXmlValue("DefMatQS", "Plattendicke")));
                    case2GeometryHit[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "HITElementstaerke"));

                    var loadCase2To3 = position.Loads.GetComponent<LoadsCase2To3>() as LoadsCase2To3;
                    // The comparison ignores case, so "Automatisch" also switches on automatic
                    // self-weight.
                    loadCase2To3.gSlabAuto = string.Equals("automatisch", GetXmlValue("DefBelastung", "EigengewichtArt"), StringComparison.InvariantCultureIgnoreCase);
                    // Self-weight is read only when it is not automatic; otherwise the stored
                    // value is left as it was.
                    if (!loadCase2To3.gSlabAuto)
                    {
                        loadCase2To3[Distributedload.kN_m2] = doubleParse(GetXmlValue("DefBelastung", "EigenlastPlatte"));
                    }
                    loadCase2To3.set_gCover(Distributedload.kN_m2, doubleParse(GetXmlValue("DefBelastung", "Belaggewicht")));
                    // The traffic load is taken from the default-value field when the type is
                    // "Vorgabewerte", and from the manual field otherwise.
                    bool isPLive = string.Equals("Vorgabewerte", GetXmlValue("DefBelastung", "VerkehrslastArt"), StringComparison.InvariantCultureIgnoreCase);
                    loadCase2To3.set_p(Distributedload.kN_m2, doubleParse(GetXmlValue("DefBelastung", isPLive ? "VerkehrslastVorgabewert" : "VerkehrslastManuell")));
                    loadCase2To3.set_gBal(Lineload.kN_m, doubleParse(GetXmlValue("DefBelastung", "Gelaendergewicht")));
                    loadCase2To3.set_mR(LineMoment.kNm_m, doubleParse(GetXmlValue("DefBelastung", "Randmoment")));
                    break;
                case "Case3":
                    // The cast to Case2SlabGeometrie reaches the width indexer, while Case3's own
                    // indexer takes the cantilever length.
                    var case3Geometry = position.Geometry.GetComponentObject<Case3SlabGeometrie>();
                    ((Case2SlabGeometrie)case3Geometry)[Linear.m] = doubleParse(GetXmlValue("DefSystem", "Plattenbreite"));
                    case3Geometry.set_L(Linear.m, doubleParse(GetXmlValue("DefSystem", "Plattenbereichslaenge")));
                    case3Geometry[Linear.m] = doubleParse(GetXmlValue("DefSystem", "Plattenausleger"));
                    ((CaseSlabGeomerie)case3Geometry)[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "c_nom"));

                    var case3GeometryHit = position.Geometry.GetComponentObject<hHitGeometry>();
                    case3GeometryHit.set_h(Linear.cm, doubleParse(GetXmlValue("DefMatQS", "Plattendicke")));
                    case3GeometryHit[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "HITElementstaerke"));

                    var loadCase3 = position.Loads.GetComponent<LoadsCase2To3>() as LoadsCase2To3;
                    loadCase3.gSlabAuto = string.Equals("automatisch", GetXmlValue("DefBelastung", "EigengewichtArt"), StringComparison.InvariantCultureIgnoreCase);
                    if (!loadCase3.gSlabAuto)
                    {
                        loadCase3[Distributedload.kN_m2] = doubleParse(GetXmlValue("DefBelastung", "EigenlastPlatte"));
                    }
                    loadCase3.set_gCover(Distributedload.kN_m2, doubleParse(GetXmlValue("DefBelastung", "Belaggewicht")));
                    bool isPLive3 = string.Equals("Vorgabewerte", GetXmlValue("DefBelastung", "VerkehrslastArt"), StringComparison.InvariantCultureIgnoreCase);
                    loadCase3.set_p(Distributedload.kN_m2, doubleParse(GetXmlValue("DefBelastung", isPLive3 ? "VerkehrslastVorgabewert" : "VerkehrslastManuell")));
                    loadCase3.set_gBal(Lineload.kN_m, doubleParse(GetXmlValue("DefBelastung", "Gelaendergewicht")));
                    loadCase3.set_mR(LineMoment.kNm_m, doubleParse(GetXmlValue("DefBelastung", "Randmoment")));
                    break;
                case "Case4":
                    // Cases 4 to 6 use the LoadsCase4To6 component, but read the same load fields
                    // as cases 2 and 3.
                    var case4Geometry = position.Geometry.GetComponentObject<Case4SlabGeometrie>();
                    case4Geometry[Linear.m] = doubleParse(GetXmlValue("DefSystem", "Plattenbreite"));
                    case4Geometry.set_L(Linear.m, doubleParse(GetXmlValue("DefSystem", "Plattenbereichslaenge")));
                    ((CaseSlabGeomerie)case4Geometry)[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "c_nom"));

                    var case4GeometryHit = position.Geometry.GetComponentObject<hHitGeometry>();
                    case4GeometryHit.set_h(Linear.cm, doubleParse(GetXmlValue("DefMatQS", "Plattendicke")));
                    case4GeometryHit[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "HITElementstaerke"));

                    var loadCase4 = position.Loads.GetComponent<LoadsCase4To6>() as LoadsCase4To6;
                    loadCase4.gSlabAuto = string.Equals("automatisch", GetXmlValue("DefBelastung", "EigengewichtArt"), StringComparison.InvariantCultureIgnoreCase);
                    if (!loadCase4.gSlabAuto)
                    {
                        loadCase4[Distributedload.kN_m2] = doubleParse(GetXmlValue("DefBelastung", "EigenlastPlatte"));
                    }
                    loadCase4.set_gCover(Distributedload.kN_m2, doubleParse(GetXmlValue("DefBelastung", "Belaggewicht")));
                    bool isPLive4 = string.Equals("Vorgabewerte", GetXmlValue("DefBelastung", "VerkehrslastArt"), StringComparison.InvariantCultureIgnoreCase);
                    loadCase4.set_p(Distributedload.kN_m2, doubleParse(GetXmlValue("DefBelastung", isPLive4 ? "VerkehrslastVorgabewert" : "VerkehrslastManuell")));
                    loadCase4.set_gBal(Lineload.kN_m, doubleParse(GetXmlValue("DefBelastung", "Gelaendergewicht")));
                    loadCase4.set_mR(LineMoment.kNm_m, doubleParse(GetXmlValue("DefBelastung", "Randmoment")));
                    break;
                case "Case5":
                    // Width goes through the Case2SlabGeometrie indexer; Case5's own indexer takes
                    // the X cantilever and set_Lky the Y cantilever.
                    var case5Geometry = position.Geometry.GetComponentObject<Case5SlabGeometrie>();
                    ((Case2SlabGeometrie)case5Geometry)[Linear.m] = doubleParse(GetXmlValue("DefSystem", "Plattenbreite"));
                    case5Geometry.set_L(Linear.m, doubleParse(GetXmlValue("DefSystem", "Plattenbereichslaenge")));
                    case5Geometry[Linear.m] = doubleParse(GetXmlValue("DefSystem", "PlattenauslegerX"));
                    case5Geometry.set_Lky(Linear.m, doubleParse(GetXmlValue("DefSystem", "PlattenauslegerY")));
                    ((CaseSlabGeomerie)case5Geometry)[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "c_nom"));

                    var case5GeometryHit = position.Geometry.GetComponentObject<hHitGeometry>();
                    case5GeometryHit.set_h(Linear.cm, doubleParse(GetXmlValue("DefMatQS", "Plattendicke")));
                    case5GeometryHit[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "HITElementstaerke"));

                    var loadCase5 = position.Loads.GetComponent<LoadsCase4To6>() as LoadsCase4To6;
                    loadCase5.gSlabAuto = string.Equals("automatisch", GetXmlValue("DefBelastung", "EigengewichtArt"), StringComparison.InvariantCultureIgnoreCase);
                    if (!loadCase5.gSlabAuto)
                    {
                        loadCase5[Distributedload.kN_m2] = doubleParse(GetXmlValue("DefBelastung", "EigenlastPlatte"));
                    }
                    loadCase5.set_gCover(Distributedload.kN_m2, doubleParse(GetXmlValue("DefBelastung", "Belaggewicht")));
                    bool isPLive5 = string.Equals("Vorgabewerte", GetXmlValue("DefBelastung", "VerkehrslastArt"), StringComparison.InvariantCultureIgnoreCase);
                    loadCase5.set_p(Distributedload.kN_m2, doubleParse(GetXmlValue("DefBelastung", isPLive5 ? "VerkehrslastVorgabewert" : "VerkehrslastManuell")));
                    loadCase5.set_gBal(Lineload.kN_m, doubleParse(GetXmlValue("DefBelastung", "Gelaendergewicht")));
                    loadCase5.set_mR(LineMoment.kNm_m, doubleParse(GetXmlValue("DefBelastung", "Randmoment")));
                    break;
                case "Case6":
                    // Case6's own indexer takes the span length, and width again goes through the
                    // Case2SlabGeometrie indexer.
                    var case6Geometry = position.Geometry.GetComponentObject<Case6SlabGeometrie>();
                    ((Case2SlabGeometrie)case6Geometry)[Linear.m] = doubleParse(GetXmlValue("DefSystem", "Plattenbreite"));
                    case6Geometry.set_L(Linear.m, doubleParse(GetXmlValue("DefSystem", "Plattenbereichslaenge")));
                    case6Geometry[Linear.m] = doubleParse(GetXmlValue("DefSystem", "Spannlaenge"));
                    ((CaseSlabGeomerie)case6Geometry)[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "c_nom"));

                    var case6GeometryHit = position.Geometry.GetComponentObject<hHitGeometry>();
                    case6GeometryHit.set_h(Linear.cm, doubleParse(GetXmlValue("DefMatQS", "Plattendicke")));
                    case6GeometryHit[Linear.cm] = doubleParse(GetXmlValue("DefMatQS", "HITElementstaerke"));

                    var loadCase6 = position.Loads.GetComponent<LoadsCase4To6>() as LoadsCase4To6;
                    loadCase6.gSlabAuto = string.Equals("automatisch", GetXmlValue("DefBelastung", "EigengewichtArt"), StringComparison.InvariantCultureIgnoreCase);
                    if (!loadCase6.gSlabAuto)
                    {
                        loadCase6[Distributedload.kN_m2] = doubleParse(GetXmlValue("DefBelastung", "EigenlastPlatte"));
                    }
                    loadCase6.set_gCover(Distributedload.kN_m2, doubleParse(GetXmlValue("DefBelastung", "Belaggewicht")));
                    bool isPLive6 = string.Equals("Vorgabewerte", GetXmlValue("DefBelastung", "VerkehrslastArt"), StringComparison.InvariantCultureIgnoreCase);
                    loadCase6.set_p(Distributedload.kN_m2, doubleParse(GetXmlValue("DefBelastung", isPLive6 ? "VerkehrslastVorgabewert" : "VerkehrslastManuell")));
                    loadCase6.set_gBal(Lineload.kN_m, doubleParse(GetXmlValue("DefBelastung", "Gelaendergewicht")));
                    loadCase6.set_mR(LineMoment.kNm_m, doubleParse(GetXmlValue("DefBelastung", "Randmoment")));
                    break;
                // Other geometry cases keep the values that came from the .hit file or from the
                // defaults.
                default:
                    break;
            }
        }

        /// <summary>
        /// Serialize the data to HIT.
        /// </summary>
        private void SaveHIT()
        {
            // Root is cleared first, so the saved file contains only this position.
            IDataElementService dataService = applicationService.GetService(typeof(IDataElementService)) as IDataElementService;
            dataService.Root.Clear();
            dataService.Root.AddElement(position);
            // Rebuilds the same path as hitFileName, so the file LoadHIT reads is overwritten.
            dataService.Root.Save(String.Format(@"{0}\{1}.hit", InputPath, InputFilename));
        }
        /// <summary>
        /// Appends an Ergebnisse element holding the digit sum, the calculation status and the
        /// grouped messages, then saves the whole exchange document over the input file.
        /// </summary>
        private void SavembAEC()
        {
            var results = new XElement("Ergebnisse");
            // Writes the digit sum from Init, not the original UUID text; a UUID with digits 3, 2
            // and 9 is reported as "14".
            results.Add(new XElement("m_strProzessUUID", uuidDigitSum.ToString()));
            var service = (ICalculation)applicationService.GetService(typeof(ICalculation));
            // Reads the calculation service's Status, so Calculation should have finished before
            // Save; the status is written as 1 if OK, 0 otherwise.
            results.Add(new XElement("Status", service.Status.OK ? 1 : 0));

            // Each call adds another Ergebnisse element, and an existing one is not replaced;
            // children added later still appear because the same element object is attached.
            xDoc.Root.Add(results);

            var messageContainingService = applicationService.GetService<IValidatingController>();
            if (messageContainingService != null)
            {
                var messages = messageContainingService.MessageList;
                // Group elements are added only when they have entries, in the order errors,
                // warnings, information.
                if (messages.Count > 0)
                {
                    var warnungElement = new XElement("Warnungen");
                    var errorElement = new XElement("Fehlermeldungen");
                    var infoElement = new XElement("Informationen");
                    for (int i = 0; i < messages.Count; i++)
                    {
                        // Messages with any status other than these three are left out.
                        switch (messages[i].Status)
                        {
                            case Status.Error:
                                errorElement.Add(new XElement("Fehler", messages[i].Text));
                                break;
                            case Status.Info:
                                infoElement.Add(new XElement("Info", messages[i].Text));
                                break;
                            case Status.Warning:
                                warnungElement.Add(new XElement("Warnung", messages[i].Text));
                                break;
                        }
                    }
                    if(errorElement.HasElements)
                        results.Add(errorElement);
                    if (warnungElement.HasElements)
                        results.Add(warnungElement);
                    if (infoElement.HasElements)
                        results.Add(infoElement);
                }
            }
            

            // Overwrites the exchange file named in Init, which keeps its input sections and now
            // holds the appended results.
            xDoc.Save(TmpFileName);

        }
        /// <summary>
        /// Adds up each single-digit match in the text, for example "3f2a-9" gives 3 + 2 + 9 = 14;
        /// text with no digits gives 0.
        /// </summary>
        private int UUIDDigitSum(String uuid)
        {
            int value = 0;
            MatchCollection mc = Regex.Matches(uuid, @"(\d)");
            for (int i = 0; i < mc.Count; i++)
            {
                value += Convert.ToInt16(mc[i].Value);
            }
            return value;
        }

        #endregion

        #endregion
    }
}
