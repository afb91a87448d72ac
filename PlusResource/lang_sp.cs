/*
 * Gives access to the Spanish texts compiled from lang_sp.resx through one shared ResourceManager,
 * which cResource picks for LanguageID.Spanish.
 */
namespace PlusResource {
    using System;

    /// <summary>Header of the generated resource class lang_sp (its texts are in lang_sp.resx).</summary>
    public partial class lang_sp {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal lang_sp() {
        }

        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                // Made on first read, then reused. The name must match the embedded resource's
                // namespace-qualified name. GetString calls that pass no culture use the thread's
                // UI culture.
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("PlusResource.lang_sp", typeof(lang_sp).Assembly);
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
    }
}
