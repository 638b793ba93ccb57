using System.Globalization;
using System.Resources;

namespace HIT.GraphicDataBase.PlugIn.DXFElementGraphic
{
    /// <summary>The plug-in's texts (PluginResource.resx).</summary>
    internal static class PluginResource
    {
        private static ResourceManager resourceManager;

        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceManager == null)
                    resourceManager = new ResourceManager("HIT.GraphicDataBase.PlugIn.DXFElementGraphic.PluginResource", typeof(PluginResource).Assembly);
                return resourceManager;
            }
        }

        internal static CultureInfo Culture { get; set; }

        internal static string TabHeaderHIT => ResourceManager.GetString("TabHeaderHIT", Culture);
        internal static string TabHeaderHeightOffset => ResourceManager.GetString("TabHeaderHeightOffset", Culture);
        internal static string ComponentThickness => ResourceManager.GetString("ComponentThickness", Culture);
        internal static string Files => ResourceManager.GetString("Files", Culture);
        internal static string MainType => ResourceManager.GetString("MainType", Culture);
        internal static string InsulatingWidth => ResourceManager.GetString("InsulatingWidth", Culture);
        internal static string Height => ResourceManager.GetString("Height", Culture);
        internal static string HeightOffset => ResourceManager.GetString("HeightOffset", Culture);
        internal static string LoadRange => ResourceManager.GetString("LoadRange", Culture);
        internal static string Length => ResourceManager.GetString("Length", Culture);
        internal static string TextSearch => ResourceManager.GetString("TextSearch", Culture);
    }
}
