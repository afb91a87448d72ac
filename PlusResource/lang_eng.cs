/*
 * Gives access to the English texts compiled from lang_eng.resx through one shared
 * ResourceManager. cResource uses it for English and for any language without its own case.
 */
namespace PlusResource {
    using System;

    /// <summary>Header of the generated resource class lang_eng (its texts are in lang_eng.resx).</summary>
    public partial class lang_eng {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal lang_eng() {
        }

        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                // Made on first read, then reused. The base name must equal the embedded
                // resource's namespace-qualified name, or lookups fail.
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("PlusResource.lang_eng", typeof(lang_eng).Assembly);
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
