using HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Graphic;
using Xunit;

namespace HIT.Tests.DxfPlugIn
{
    /// <summary>The WinForms view of the detail picture (frmView, as the graphic host wraps it): the name offered when the picture is saved.</summary>
    public class DetailViewTests
    {
        [Fact]
        public void SavingOffersTheGraphicNameOrPositionWithoutOne()
        {
            var graphic = new DetailGraphic();
            using (var form = new frmView(graphic.Picture))
            {
                Assert.Equal("Position", graphic.Picture.ContextMenuProvider.GetFileName());

                form.GraphicName = "HIT-SP MVX-0905-18-100-30";

                Assert.Equal("HIT-SP MVX-0905-18-100-30", graphic.Picture.ContextMenuProvider.GetFileName());
            }
        }
    }
}
