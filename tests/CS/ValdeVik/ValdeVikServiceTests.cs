/*
 * Runs the AEC exchange service end to end through files in a temporary folder. ExchangeFile
 * writes an exchange XML with a general part, system, material and load sections. Init takes
 * command-line arguments naming that file, Load puts its values into the position that becomes the
 * view controller's model, and Save writes a .hit project and an Ergebnisse block back into the
 * exchange file, so the calls go Init, Load, Save. The constructor switches the program mode to
 * HIT and creates the folder. Dispose restores the mode and removes the files.
 * FinishedCalculationFactory supplies the calculation whose status Save reports.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Linq;
using HIT.Contract;
using HIT.Project;
using HIT.Services;
using Moq;
using SellaVia.Common;
using SellaVia.Measurement;
using Xunit;

namespace HIT.Tests.ValdeVik
{
    /// <summary>
    /// Registered in the tests' Services config under ICalculation, which has no implementation in
    /// the build: a finished calculation whose status is OK (Save writes it back as Status 1).
    /// </summary>
    public class FinishedCalculationFactory : IServiceFactory
    {
        public IService CreateService()
        {
            // The nested expression makes Moq set up a Status mock whose OK returns true.
            return Mock.Of<ICalculation>(c => c.Status.OK == true);
        }
    }

    /// <summary>038's AEC exchange service as the program gets it from the Services section.</summary>
    public class ValdeVikServiceTests : IDisposable
    {
        /// <summary>
        /// xUnit creates a new class instance per test, so every test gets its own uniquely named
        /// folder.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Field initializers run before the constructor body, so this holds the mode from before
        /// the switch to HIT, and Dispose puts it back.
        /// </summary>
        private readonly EProgramMode mode = ProgramProperties.ProgramMode;

        public ValdeVikServiceTests()
        {
            Directory.CreateDirectory(folder);
            ProgramProperties.ProgramMode = EProgramMode.HIT;
        }

        public void Dispose()
        {
            ProgramProperties.ProgramMode = mode;
            // The .hit file is deleted under the same backslash-joined name that the service
            // writes. Where a backslash is not a separator, that path lies outside the folder, so
            // the recursive folder delete would not reach it. File.Delete does nothing if the file
            // is absent.
            File.Delete(folder + @"\balkon.hit");
            Directory.Delete(folder, true);
        }

        /// <summary>An exchange file as the AEC program writes it, for the slab "balkon" in the test folder.</summary>
        private string ExchangeFile(string posTyp, XElement system, XElement matQS, XElement loads)
        {
            // Each call writes the same exchange.xml, overwriting any earlier one in this folder.
            var file = Path.Combine(folder, "exchange.xml");
            // Only the children of the passed "s" elements are copied, so their own name never
            // reaches the file. PosTyp always comes first in DefSystem. DefMatQS always holds both
            // concretes, a slab thickness of 22, an element thickness of 18 and a cover of 3.5
            // before the caller's entries.
            new XDocument(new XElement("mbAEC",
                new XElement("Allgemein",
                    new XElement("m_strEingabePfad", folder),
                    new XElement("m_strEingabeDateiname", "balkon"),
                    new XElement("m_nSprache", "0"),
                    new XElement("m_strProzessUUID", "a1b2-3c")),
                new XElement("Eingabe",
                    new XElement("DefSystem", new XElement("PosTyp", posTyp), system.Elements()),
                    new XElement("DefMatQS", new XElement("C_Normalbeton_Balkon", "aiC25_30"), new XElement("C_Normalbeton", "aiC30_37"),
                                 new XElement("Plattendicke", "22"), new XElement("HITElementstaerke", "18"), new XElement("c_nom", "3.5"), matQS.Elements()),
                    new XElement("DefBelastung", loads.Elements())))).Save(file);
            return file;
        }

        private string Case3File()
        {
            return ExchangeFile("aiFall3",
                new XElement("s", new XElement("Plattenbreite", "4.5"), new XElement("Plattenbereichslaenge", "2.5"), new XElement("Plattenausleger", "1.2")),
                new XElement("s", new XElement("HITElementdicke", "120")),
                new XElement("s", new XElement("EigengewichtArt", "manuell"), new XElement("EigenlastPlatte", "5.5"), new XElement("Belaggewicht", "1.5"),
                                  new XElement("VerkehrslastArt", "Vorgabewerte"), new XElement("VerkehrslastVorgabewert", "4"), new XElement("VerkehrslastManuell", "9"),
                                  new XElement("Gelaendergewicht", "0.8"), new XElement("Randmoment", "2")));
        }

        private static HitPosition CurrentPosition()
        {
            // The cast throws if Load left a model that is not a HitPosition.
            return (HitPosition)ApplicationServices.getSingletonService<IViewController>().Model;
        }

        [Fact]
        public void LoadPutsTheExchangeInputIntoThePosition()
        {
            var service = ApplicationServices.getSingletonService<ImbAECService>();
            // The first argument stands for the program; in this form the exchange file is the
            // second.
            service.Init(new[] { "HIT.exe", Case3File() });
            service.Load();

            var position = CurrentPosition();
            // The file names no design code, yet Load is expected to set "DIN 1045-1 HIT2".
            Assert.Equal("DIN 1045-1 HIT2", position.GeneralStatements.DesignCode);
            Assert.Equal("Case3", position.Geometry.GeometryCase);
            Assert.Equal("C25/30", position.GeneralStatements.Concrete.Name);
            Assert.Equal("C30/37", position.GeneralStatements.ConcreteSlab.Name);
            // HITElementdicke 120 gives SP here, while 80 gives HP in the next test.
            Assert.Equal(EInsulatingWidth.SP, position.GeneralStatements.InsulatingWidth);
            var geometry = position.Geometry.GetComponentObject<Case3SlabGeometrie>();
            // Values arrive in m and cm and are read back in mm: Plattenbreite 4.5 gives 4500,
            // Plattenbereichslaenge 2.5 gives L 2500, Plattenausleger 1.2 gives 1200 and c_nom 3.5
            // gives 35.
            Assert.Equal(4500, ((Case2SlabGeometrie)geometry)[Linear.mm], 3);
            Assert.Equal(2500, geometry.get_L(Linear.mm), 3);
            Assert.Equal(1200, geometry[Linear.mm], 3);
            Assert.Equal(35, ((CaseSlabGeomerie)geometry)[Linear.mm], 3);
            var hit = position.Geometry.GetComponentObject<hHitGeometry>();
            // Plattendicke 22 gives the slab height of 220 mm, and HITElementstaerke 18 gives the
            // element height of 180 mm.
            Assert.Equal(220, hit.get_h(Linear.mm), 3);
            Assert.Equal(180, hit[Linear.mm], 3);
            var loads = (LoadsCase2To3)position.Loads.GetComponent<LoadsCase2To3>();
            // EigengewichtArt "manuell" turns off the automatic slab weight, so EigenlastPlatte
            // 5.5 is taken as it is.
            Assert.False(loads.gSlabAuto);
            Assert.Equal(5.5, loads[Distributedload.kN_m2], 6);
            Assert.Equal(1.5, loads.get_gCover(Distributedload.kN_m2), 6);
            // "Vorgabewerte" reads the default live load, not the manual one.
            Assert.Equal(4, loads.get_p(Distributedload.kN_m2), 6);
            // Gelaendergewicht and Randmoment carry over unchanged, as 0.8 kN/m and 2 kNm/m.
            Assert.Equal(0.8, loads.get_gBal(Lineload.kN_m), 6);
            Assert.Equal(2, loads.get_mR(LineMoment.kNm_m), 6);
        }

        [Fact]
        public void AValdeVikStartReadsTheFileFromTheThirdArgumentAndAnElementCase()
        {
            var file = ExchangeFile("aiFall1_1",
                new XElement("s", new XElement("AnzahlDerElemente", "4")),
                new XElement("s", new XElement("HITElementdicke", "80")),
                new XElement("s", new XElement("MomentMax", "-12.5"), new XElement("MomentMin", "-20"), new XElement("QuerkraftMax", "30"), new XElement("QuerkraftMin", "10")));
            var service = ApplicationServices.getSingletonService<ImbAECService>();
            // With "/aec" as the second argument, the file is read from the third.
            service.Init(new[] { "valdeVik.exe", "/aec", file });
            service.Load();

            var position = CurrentPosition();
            Assert.Equal("Case1_1", position.Geometry.GeometryCase);
            Assert.Equal(EInsulatingWidth.HP, position.GeneralStatements.InsulatingWidth);
            var geometry = position.Geometry.GetComponentObject<Case1Dot1SlabGeometrie>();
            // AnzahlDerElemente 4 becomes the element count, and c_nom 3.5 cm becomes 35 mm.
            Assert.Equal(4, geometry.Count);
            Assert.Equal(35, geometry[Linear.mm], 3);
            var loads = (LoadsMassVAndVasM)position.Loads.GetComponent<LoadsMassVAndVasM>();
            // MomentMax and MomentMin become the maximum and minimum moment, and QuerkraftMax and
            // QuerkraftMin the shear limits, each with its value and sign unchanged.
            Assert.Equal(-12.5, loads[LineMoment.kNm_m], 6);
            Assert.Equal(-20, loads.get_minM(LineMoment.kNm_m), 6);
            Assert.Equal(30, loads.get_maxV(Lineload.kN_m), 6);
            Assert.Equal(10, loads.get_minV(Lineload.kN_m), 6);
        }

        [Fact]
        public void SaveWritesTheHitFileAndTheResultsIntoTheExchangeFile()
        {
            var file = Case3File();
            // A new project, as the program starts: its position is the view's model and the
            // specification for new positions.
            HitData.GetInstance().Clear();
            var service = ApplicationServices.getSingletonService<ImbAECService>();
            service.Init(new[] { "HIT.exe", file });
            service.Load();
            // Save runs after Load, so it writes the loaded position and the calculation status
            // from the registered mock.
            service.Save();

            // The service joins the name with a backslash: a folder separator under MONO_IOMAP=all.
            var hit = new XmlDocument();
            hit.LoadXml(File.ReadAllText(folder + @"\balkon.hit"));
            // The loaded position is added last (the cleared data keeps its new position "1").
            var geometry = hit.DocumentElement.SelectSingleNode("CALCULATION_LIST").LastChild.SelectSingleNode("Geometry");
            Assert.Equal("Case3", geometry.SelectSingleNode("GeometryCase/@value").Value);
            Assert.Equal("4500", geometry.SelectSingleNode("B/@value").Value);
            // Single throws unless Save wrote exactly one Ergebnisse element.
            var results = XDocument.Load(file).Root.Elements("Ergebnisse").Single();
            // The UUID "a1b2-3c" comes back as its digit sum.
            Assert.Equal("6", results.Element("m_strProzessUUID").Value);
            // "1" is how the mocked calculation's OK status is written.
            Assert.Equal("1", results.Element("Status").Value);
        }
    }
}
