namespace ScanIns.Properties {
    /// <summary>
    ///   The program's images (Resources.resx), read through its ResourceManager.
    /// </summary>
    internal class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources() {
        }

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("ScanIns.Properties.Resources", typeof(Resources).Assembly);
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

        internal static System.Drawing.Bitmap scanselect2 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("scanselect2", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap scanner2 {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("scanner2", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap Save {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("Save", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap Delete_Blue {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("Delete_Blue", resourceCulture)));
            }
        }

        internal static System.Drawing.Bitmap info1p {
            get {
                return ((System.Drawing.Bitmap)(ResourceManager.GetObject("info1p", resourceCulture)));
            }
        }
    }
}
