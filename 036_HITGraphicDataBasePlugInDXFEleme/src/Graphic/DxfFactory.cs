/*
 * Holds a graphic service and a graphic database, each passed through ThrowIfNull when the factory
 * is built, and creates detail graphics wired to that service.
 */
using SellaVia.ViewGraphic;
using HIT.Contract;
using HIT.Data.Graphic;
using FentaVan.Extensions;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic.Graphic
{
    sealed class DxfFactory
    {
        private readonly IGraphicService m_graphicService;
        private readonly IHitGraphicDataBase m_graphicDatabase;

        public DxfFactory(IGraphicService service, IHitGraphicDataBase dataBase)
        {
            m_graphicService = service.ThrowIfNull("service");
            m_graphicDatabase = dataBase.ThrowIfNull("dataBase");
        }

        public IGraphicService GraphicService
        {
            get
            {
                return m_graphicService;
            }
        }

        public IHitGraphicDataBase GraphicDataBase
        {
            get
            {
                return m_graphicDatabase;
            }
        }

        /// <summary>
        /// Each call returns a new DetailGraphic with type labels on; only the service is handed to
        /// it, not the database.
        /// </summary>
        public DetailGraphic CreateNewGraphic()
        {
            return new DetailGraphic
            { 
                GraphicService = GraphicService,
                AutoAddElementType = true,
            };
        }
    }
}
