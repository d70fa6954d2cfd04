namespace AlmeDex.OBVARIX.Invoice.DashBoard.Properties {
    /// <summary>
    ///   The part's resources: the texts in Italian (Resources.resx, and Resources.it.resx for a name that differs
    ///   only in case from an image) and English (Resources.en.resx), read by key through the ResourceManager, and
    ///   the images (Resources.resx), read through the properties below.
    /// </summary>
    internal class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources() {
        }

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("AlmeDex.OBVARIX.Invoice.DashBoard.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        internal static System.Drawing.Bitmap undo24x24 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("undo24x24", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap save24x24 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("save24x24", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap checkmark_24 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("checkmark_24", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap clear_filters {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("clear_filters", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap filter {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("filter", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap restart {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("restart", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap import {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("import", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap export {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("export", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap info {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("info", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap overview_pages_2 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("overview_pages_2", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap refrefh {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("refrefh", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap show_property {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("show_property", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap view_details {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("view_details", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap icons8_progredire_24_2 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("icons8_progredire_24_2", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap eye_16 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("eye_16", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap note_24 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("note_24", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap print_24 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("print_24", resourceCulture)));
            }
        }
    }
}
