/*
 * Exposes one embedded bitmap through a resource manager that is created on the first read and
 * kept in a static field, so every later read reuses it.
 */
namespace SellaVia.SoftRegAuto.MiviRia.My.Resources
{
    /// <summary>The resources frmStarter reads through the VB-style My.Resources.</summary>
    internal static class Resources
    {
        private static System.Resources.ResourceManager s_resourceManager;

        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (s_resourceManager == null)
                {
                    s_resourceManager = new System.Resources.ResourceManager("SellaVia.SoftRegAuto.MiviRia.My.Resources.Resources", typeof(Resources).Assembly);
                }
                return s_resourceManager;
            }
        }

        internal static System.Drawing.Bitmap Dalnono_MELTETIX_Logo_96dpi_110x85
        {
            // A name missing from the resources gives null; an object of another type makes the
            // cast throw.
            get { return (System.Drawing.Bitmap)ResourceManager.GetObject("Dalnono_MELTETIX_Logo_96dpi_110x85"); }
        }
    }
}
