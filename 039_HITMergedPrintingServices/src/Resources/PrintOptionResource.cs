namespace HIT.MergedPrinting.Resources
{
    /// <summary>The strings of the merged printing (PrintOptionResource.resx).</summary>
    public class PrintOptionResource
    {
        private static global::System.Resources.ResourceManager resourceMan;

        internal PrintOptionResource()
        {
        }

        public static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("HIT.MergedPrinting.Resources.PrintOptionResource", typeof(PrintOptionResource).Assembly);
                return resourceMan;
            }
        }

        public static global::System.Globalization.CultureInfo Culture { get; set; }

        /// <summary>Watermark of a page whose calculation or validation failed.</summary>
        public static string NotSuccessful
        {
            get { return ResourceManager.GetString("NotSuccessful", Culture); }
        }
    }
}
