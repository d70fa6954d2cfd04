namespace AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.Properties {
    /// <summary>
    ///   The part's resources (Resources.resx), read through its ResourceManager.
    /// </summary>
    internal class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources() {
        }

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("AlmeDex.OBVARIX.Invoice.DashBoard.WinControls.Properties.Resources", typeof(Resources).Assembly);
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

        internal static System.Drawing.Bitmap downloading_24 {
            get {
                object obj = ResourceManager.GetObject("downloading_24", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
    }
}
