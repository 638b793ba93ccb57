using System.Collections.Generic;
using System.IO;
using HIT.Contract;
using HIT.Data.Graphic;
using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Graphic;
using SellaVia.ViewGraphic;
using Xunit;

namespace HIT.Tests.DxfPlugIn
{
    /// <summary>
    /// The DXF export of one element, as the plug-in's export loop runs it: the detail graphic of the
    /// element's graphic (from the graphic service, a double here: 034 is not in the build) written as "&lt;Type&gt;.dxf".
    /// </summary>
    public class DxfExportTests
    {
        /// <summary>
        /// Carries only the type name; Element is always null.
        /// </summary>
        private sealed class BaseInfo : IBaseInfo
        {
            public string Type { get; set; }
            public IHitElement Element => null;
        }

        private sealed class GraphicElement : IGraphicElement
        {
            public IBaseInfo BaseInfo { get; set; }
            public List<IGraphicItem> Items { get; } = new List<IGraphicItem>();
        }

        private sealed class GraphicDataBase : IHitGraphicDataBase
        {
            public string Name => "GraphicDataBase";
            /// <summary>
            /// The string overload always yields an element carrying that type. The IHitElement
            /// overload always returns null, which stands for an element without a graphic.
            /// </summary>
            public IGraphicElement GetGraphicElement(string type) => new GraphicElement { BaseInfo = new BaseInfo { Type = type } };
            public IGraphicElement GetGraphicElement(IHitElement element) => null;
        }

        /// <summary>Draws the element as one 1000 x 180 mm outline line.</summary>
        private sealed class LineGraphicService : IGraphicService
        {
            public string Name => "GraphicService";
            public IGraphicWindows GraphicWindows => null;

            /// <summary>
            /// Ignores the element and returns one line set with the values 0, 0, 1000, 180. The
            /// 1000 later appears in the file as "1000.0".
            /// </summary>
            public vp_PartPicture GetElementDetailGrapic(IGraphicElement element, vp_Viewport viewport)
            {
                var picture = new vp_PartPicture(viewport);
                var line = new vp_Line(viewport);
                line.SetValue(0, 0, 1000, 180);
                picture.Add(line);
                return picture;
            }
        }

        [Fact]
        public void TheDetailPictureIsWrittenAsTypeDxfWithItsLineAndTypeLabel()
        {
            var factory = new DxfFactory(new LineGraphicService(), new GraphicDataBase());
            IGraphicElement contract = factory.GraphicDataBase.GetGraphicElement("HIT-SP MVX-0905-18-100-30");
            string folder = Path.Combine(Path.GetTempPath(), "DxfPlugIn");
            Directory.CreateDirectory(folder);

            var graphic = factory.CreateNewGraphic();
            graphic.GraphicElement = contract;
            // "/" is replaced because it would act as a path separator. This type name has none,
            // so the file is "HIT-SP MVX-0905-18-100-30.dxf".
            string path = Path.Combine(folder, contract.BaseInfo.Type.Replace("/", "_") + ".dxf");
            graphic.Picture.DXF(path);

            string dxf = File.ReadAllText(path);
            Assert.Contains("ENTITIES", dxf);
            // Removing CR lets the check pass with either CRLF or LF line endings.
            Assert.Contains("\nLINE", dxf.Replace("\r", ""));
            // The type name written into the file shows that the type label is exported with the
            // line.
            Assert.Contains("HIT-SP MVX-0905-18-100-30", dxf);
            Assert.Contains("1000.0", dxf);
        }

        [Fact]
        public void AnElementWithoutGraphicClearsThePreviousPicture()
        {
            var factory = new DxfFactory(new LineGraphicService(), new GraphicDataBase());
            var graphic = factory.CreateNewGraphic();
            graphic.GraphicElement = factory.GraphicDataBase.GetGraphicElement("HIT-SP MVX-0905-18-100-30");
            Assert.NotEmpty(graphic.Picture.Collection);

            // The cast selects the IHitElement overload, whose null result must reset both the
            // element and the picture.
            graphic.GraphicElement = factory.GraphicDataBase.GetGraphicElement((IHitElement)null);

            Assert.Null(graphic.GraphicElement);
            Assert.Empty(graphic.Picture.Collection);
        }
    }
}
