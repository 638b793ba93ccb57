using HIT.Contract;
using System.Collections.Generic;
using System.Drawing;

namespace HIT.Options
{
    /// <summary>
    /// The colours of the 2D view, from the config entries "Options2D.&lt;property name&gt;".
    /// </summary>
    public class Options2D : OptionGroup, IOptions2D
    {
        public Options2D(OptionFactory factory, Dictionary<string, IOptionReference> options)
            : base(factory, options, "Options2D")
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
        public Option<Color> DimensionLineColorOption { get; private set; }
        public Option<Color> FK_ElementColorOption { get; private set; }
        public Option<Color> InteriorSlabColorOption { get; private set; }
        public Option<Color> LoadColorOption { get; private set; }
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

        public Options2D Clone()
        {
            return CloneOptions<Options2D>();
        }
    }
}
