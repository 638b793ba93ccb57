/*
 * Supplies the 2D colour options page with a localized caption for each colour setting. It also
 * exposes the options service, so the view labels its rows from this class and reaches the option
 * values through OptionService.
 */
using FentaVan.Extensions;
using FentaVan.WPF.Controls;
using HIT.Contract;
using HIT.Options.Properties;
using SellaVia;

namespace HIT.Options
{
    internal class Options2DViewModel : AbstractViewModel
    {
        #region Aliases

        #endregion

        #region Private fields 

        /// <summary>
        /// Readonly and assigned only by the constructor that takes a service. It stays null when
        /// the parameterless constructor is used.
        /// </summary>
        private readonly IOptionsService m_optionService;
        #endregion

        #region Constructors 
        /// <summary>
        /// With this constructor, OptionService returns null, so any binding that goes through it
        /// finds nothing.
        /// </summary>
        public Options2DViewModel()
        {

        }

        /// <summary>
        /// Chains to the parameterless constructor first. It then stores whatever ThrowIfNull
        /// returns for the given service, passing the parameter name for the check.
        /// </summary>
        public Options2DViewModel(IOptionsService optionService)
            : this()
        {
            m_optionService = optionService.ThrowIfNull("optionService");
        }
        #endregion

        #region Public Properties 

        /// <summary>
        /// Each *Option property reads its resource string on every get; nothing is cached in this
        /// class.
        /// </summary>
        public string BackgroundColorOption
        { get { return Resources.BackgroundColor; } }

        public string BD_ElementColorOption
        { get { return Resources.BdElementColor; } }

        public string BQ_ElementColorOption
        { get { return Resources.BqElementColor; } }

        public string BQshort_ElementColorOption
        { get { return Resources.BqShortElementColor; } }

        public string BQZ_ElementColorOption
        { get { return Resources.BqzElementColor; } }

        public string BQZshort_ElementColorOption
        { get { return Resources.BqzShortElementColor; } }

        public string BX_ElementColorOption
        { get { return Resources.BxElementColor; } }

        public string BXECK_ElementColorOption
        { get { return Resources.BxEckElementColor; } }

        public string BXMOD_ElementColorOption
        { get { return Resources.BxModElementColor; } }

        public string DD_ElementColorOption
        { get { return Resources.DdElementColor; } }

        public string DEFAULT_ElementColorOption
        { get { return Resources.DefaultElementColor; } }

        public string DimensionLineColorOption
        { get { return Resources.DimensionLineColor; } }

        public string FK_ElementColorOption
        { get { return Resources.FkElementColor; } }

        public string InteriorSlabColorOption
        { get { return Resources.InteriorSlabColor; } }

        public string LoadColorOption
        { get { return Resources.LoadColor; } }

        public string MD_ElementColorOption
        { get { return Resources.MdElementColor; } }

        public string MV_ElementColorOption
        { get { return Resources.MvElementColor; } }

        public string MVX_ElementColorOption
        { get { return Resources.MvxElementColor; } }

        public string MVXL_ElementColorOption
        { get { return Resources.MvxlElementColor; } }

        public string SlabColorOption
        { get { return Resources.SlabColor; } }

        public string VT_ElementColorOption
        { get { return Resources.VtElementColor; } }

        public string ZD_ElementColorOption
        { get { return Resources.ZdElementColor; } }

        public string ZV_ElementColorOption
        { get { return Resources.ZvElementColor; } }

        public string ZDX_ElementColorOption
        { get { return Resources.ZdxElementColor; } }

        public string ZVX_ElementColorOption
        { get { return Resources.ZvxElementColor; } }

        public string DDL_ElementColorOption
        { get { return Resources.DdlElementColor; } }

        public string DVL_ElementColorOption
        { get { return Resources.DvlElementColor; } }

        public string HT_ElementColorOption
        { get { return Resources.HTElementColor; } }

        public string TA_ElementColorOption
        { get { return Resources.TAElementColor; } }
        /// <summary>
        /// This class holds no colour values itself, so the view has to reach them through this
        /// service.
        /// </summary>
        public IOptionsService OptionService
        {
            get { return m_optionService; }
        }
        #endregion
    }
}
