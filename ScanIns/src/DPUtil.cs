namespace ScanIns
{
    /// <summary>
    /// The scanner control's setting values (AxSCANNERLib.AxScanner), as ScanMainForm's comments number them.
    /// </summary>
    public class DPUtil
    {
        /// <summary>PixelType</summary>
        public enum ePixelType { Black_White = 0, GrayScale = 1, Color = 2 }

        /// <summary>TIFCompression</summary>
        public enum eTiffCompression { nocompression = 0, lzwCompression = 1, ccitt3 = 2, rleCompression = 3, ccitt4 = 4 }

        /// <summary>View</summary>
        public enum eViewType { VIEW_ACTUALSIZE = 0 }

        /// <summary>The page view argument of SaveAllPage2PDF / SaveAllPage2TIF.</summary>
        public enum ePageView { PageViewStandard = 0 }
    }
}
