namespace HIT.Windows.Docking.Properties
{
    /// <summary>The panel captions (Resources.resx).</summary>
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("HIT.Windows.Docking.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture { get; set; }

        internal static string VIEW_2D_HEADER { get { return ResourceManager.GetString("VIEW_2D_HEADER", Culture); } }
        internal static string VIEW_3D_HEADER { get { return ResourceManager.GetString("VIEW_3D_HEADER", Culture); } }
        internal static string VIEW_FEM_HEADER { get { return ResourceManager.GetString("VIEW_FEM_HEADER", Culture); } }
        internal static string VIEW_PRINTING_HEADER { get { return ResourceManager.GetString("VIEW_PRINTING_HEADER", Culture); } }
        internal static string VIEW_VALIDATION_HEADER { get { return ResourceManager.GetString("VIEW_VALIDATION_HEADER", Culture); } }
        internal static string VIEW_RESULTS_HEADER { get { return ResourceManager.GetString("VIEW_RESULTS_HEADER", Culture); } }
        internal static string VIEW_POSITIONS_HEADER { get { return ResourceManager.GetString("VIEW_POSITIONS_HEADER", Culture); } }
        internal static string VIEW_ELEMENTS_HEADER { get { return ResourceManager.GetString("VIEW_ELEMENTS_HEADER", Culture); } }
        internal static string VIEW_INPUT_HEADER { get { return ResourceManager.GetString("VIEW_INPUT_HEADER", Culture); } }
        internal static string VIEW_PROJECTEXPLORER_HEADER { get { return ResourceManager.GetString("VIEW_PROJECTEXPLORER_HEADER", Culture); } }
    }
}
