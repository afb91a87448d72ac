/*
 * Gives access to the Swedish-named texts compiled from lang_swe.resx through one shared
 * ResourceManager, built the same way as the other language classes.
 */
namespace PlusResource {
    using System;

    /// <summary>Header of the generated resource class lang_swe (its texts are in lang_swe.resx).</summary>
    public partial class lang_swe {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal lang_swe() {
        }

        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                // Made on first read, then reused. The name must match the embedded resource's
                // namespace-qualified name. GetString calls that pass no culture use the thread's
                // UI culture.
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("PlusResource.lang_swe", typeof(lang_swe).Assembly);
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
