using HIT.Contract;
using System.Collections.Generic;
using System.Windows.Media;

namespace HIT.Options
{
    /// <summary>
    /// The colours of the 3D view, from the config entries "Options3D.&lt;property name&gt;".
    /// </summary>
    public class Options3D : OptionGroup, IOptions3D
    {
        public Options3D(OptionFactory factory, Dictionary<string, IOptionReference> options)
            : base(factory, options, "Options3D")
        {
        }

        public Option<Color> BackgroundColorOption { get; private set; }
        public Option<Color> BD_ElementColorOption { get; private set; }
        public Option<Color> BQ_ElementColorOption { get; private set; }
        public Option<Color> BQshort_ElementColorOption { get; private set; }
        public Option<Color> BQZ_ElementColorOption { get; private set; }
        public Option<Color> BQZshort_ElementColorOption { get; private set; }
        public Option<Color> BX_ElementColorOption { get; private set; }
        public Option<Color> BXECK_ElementColorOption { get; private set; }
        public Option<Color> BXMOD_ElementColorOption { get; private set; }
        public Option<Color> DD_ElementColorOption { get; private set; }
        public Option<Color> DEFAULT_ElementColorOption { get; private set; }
        public Option<Color> FK_ElementColorOption { get; private set; }
        public Option<Color> InteriorSlabColorOption { get; private set; }
        public Option<Color> MD_ElementColorOption { get; private set; }
        public Option<Color> MV_ElementColorOption { get; private set; }
        public Option<Color> MVX_ElementColorOption { get; private set; }
        public Option<Color> SlabColorOption { get; private set; }
        public Option<Color> VT_ElementColorOption { get; private set; }
        public Option<Color> ZD_ElementColorOption { get; private set; }
        public Option<Color> ZV_ElementColorOption { get; private set; }
        public Option<Color> ZDX_ElementColorOption { get; private set; }
        public Option<Color> ZVX_ElementColorOption { get; private set; }
        public Option<Color> DDL_ElementColorOption { get; private set; }
        public Option<Color> DVL_ElementColorOption { get; private set; }
        public Option<Color> MVXL_ElementColorOption { get; private set; }
        public Option<Color> HT_ElementColorOption { get; private set; }
        public Option<Color> TA_ElementColorOption { get; private set; }

        IOption<Color> IOptions3D.BackgroundColorOption => BackgroundColorOption;
        IOption<Color> IOptions3D.SlabColorOption => SlabColorOption;
        IOption<Color> IOptions3D.InteriorSlabColorOption => InteriorSlabColorOption;
        IOption<Color> IOptions3D.DEFAULT_ElementColorOption => DEFAULT_ElementColorOption;
        IOption<Color> IOptions3D.BD_ElementColorOption => BD_ElementColorOption;
        IOption<Color> IOptions3D.BQ_ElementColorOption => BQ_ElementColorOption;
        IOption<Color> IOptions3D.BQshort_ElementColorOption => BQshort_ElementColorOption;
        IOption<Color> IOptions3D.BQZ_ElementColorOption => BQZ_ElementColorOption;
        IOption<Color> IOptions3D.BQZshort_ElementColorOption => BQZshort_ElementColorOption;
        IOption<Color> IOptions3D.BX_ElementColorOption => BX_ElementColorOption;
        IOption<Color> IOptions3D.BXECK_ElementColorOption => BXECK_ElementColorOption;
        IOption<Color> IOptions3D.BXMOD_ElementColorOption => BXMOD_ElementColorOption;
        IOption<Color> IOptions3D.DD_ElementColorOption => DD_ElementColorOption;
        IOption<Color> IOptions3D.DDL_ElementColorOption => DDL_ElementColorOption;
        IOption<Color> IOptions3D.DVL_ElementColorOption => DVL_ElementColorOption;
        IOption<Color> IOptions3D.FK_ElementColorOption => FK_ElementColorOption;
        IOption<Color> IOptions3D.MD_ElementColorOption => MD_ElementColorOption;
        IOption<Color> IOptions3D.MV_ElementColorOption => MV_ElementColorOption;
        IOption<Color> IOptions3D.MVX_ElementColorOption => MVX_ElementColorOption;
        IOption<Color> IOptions3D.MVXL_ElementColorOption => MVXL_ElementColorOption;
        IOption<Color> IOptions3D.VT_ElementColorOption => VT_ElementColorOption;
        IOption<Color> IOptions3D.ZD_ElementColorOption => ZD_ElementColorOption;
        IOption<Color> IOptions3D.ZDX_ElementColorOption => ZDX_ElementColorOption;
        IOption<Color> IOptions3D.ZV_ElementColorOption => ZV_ElementColorOption;
        IOption<Color> IOptions3D.ZVX_ElementColorOption => ZVX_ElementColorOption;

        public Options3D Clone()
        {
            return CloneOptions<Options3D>();
        }
    }
}
