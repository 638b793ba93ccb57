namespace HIT.Resources {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings (WizardResource.resx).
    /// </summary>
    public class WizardResource {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal WizardResource() {
        }

        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("HIT.Resources.WizardResource", typeof(WizardResource).Assembly);
                }
                return resourceMan;
            }
        }

        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        public static string WizardTitel {
            get {
                return ResourceManager.GetString("WizardTitel", resourceCulture);
            }
        }

        public static string Cancel {
            get {
                return ResourceManager.GetString("Cancel", resourceCulture);
            }
        }

        public static string Back {
            get {
                return ResourceManager.GetString("Back", resourceCulture);
            }
        }

        public static string Next {
            get {
                return ResourceManager.GetString("Next", resourceCulture);
            }
        }

        public static string Finished {
            get {
                return ResourceManager.GetString("Finished", resourceCulture);
            }
        }
    }
}
