/*
 * Supplies the numeric return codes that the invoice-processing functions report. Success is a
 * fixed constant, and each file and XML code is a getter that reads InternalOBVARIXVer from
 * MainDllUtl.dataModule.ConfigData on every access. Such a getter returns a small code when that
 * version is 1 or less, and the same code moved 100 further from zero otherwise. The parameter and
 * XSD path codes at the end ignore the version. Because the version is read each time,
 * MainDllUtl.dataModule must be set up before any version-dependent getter is used, and a change
 * to the version changes every later result.
 */
namespace AlmeDex.OBVARIX.Invoice.DashBoard.Utilities
{
    /// <summary>
    /// Function return code class
    /// </summary>
    public class FncRetCodeClass
    {
        /// <summary>
        /// This is the only compile-time constant here, so it is the only code usable as a switch
        /// case label; the others are properties and need if comparisons.
        /// </summary>
        public const int Success = 0;

        /// <summary>
        /// XML is validated but with warning
        /// </summary>
        public static int XmlValidatedWithWarning
        {
            get 
            {
                // Version 0, 1 or any negative value takes this branch; for example version 1
                // gives 1 and version 2 gives 101.
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return 1;
                }
                else
                {
                    return 101;
                }
            }
        }

        /// <summary>
        /// XML not validated
        /// </summary>
        public static int XmlNotValidatedError
        {
            // The positive codes in this class cover XML validation and the file steps after a
            // database insert; here version 2 maps 2 to 102.
            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return 2;
                }
                else
                {
                    return 102;
                }
            }
        }

        /// <summary>
        /// File delete failed after insert to DB
        /// </summary>
        public static int FileDeleteFailedAfterInsertDB
        {
            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return 3;
                }
                else  
                {
                    return 103;
                }
            }
        }

        /// <summary>
        /// file copy contextual sending failed 
        /// </summary>
        public static int FileCopyContextualSendingFailed
        {
            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return 4;
                }
                else
                {
                    return 104;
                }
            }
        }

        /// <summary>
        /// file name is empty
        /// </summary>
        public static int FileNameEmpty
        {
            // Negative codes mark failures before or while reading a file; each moves from -n to
            // -(100 + n) for versions above 1, so FileNameEmpty goes from -1 to -101.
            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return -1;
                }
                else
                {
                    return -101;
                }
            }
        }

        /// <summary>
        /// Xml file doesn't exist
        /// </summary>
        public static int XmlFileNotExist
        {
            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return -2;
                }
                else
                {
                    return -102;
                }
            }
        }

        /// <summary>
        /// DB Table Insert error
        /// </summary>
        public static int RecordDBInsertError
        {
            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return -3;
                }
                else
                {
                    return -103;
                }
            }
        }

        /// <summary>
        /// Duplicate file NAme
        /// </summary>
        public static int DuplicateFileName
        {
            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return -4;
                }
                else
                {
                    return -104;
                }
            }
        }

        /// <summary>
        /// File not scanned correctly as PIVA is not there in header
        /// </summary>
        public static int FileNotScannedNoPIVA
        {
            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return -5;
                }
                else
                {
                    return -105;
                }
            }
        }



        /// <summary>
        /// Received Invoice already Present
        /// </summary>
        public static int ReceivedInvoiceAlreadyPresent
        {

            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return -6;
                }
                else
                {
                    return -106;
                }
            }
        }

        /// <summary>
        /// File Read exception 
        /// </summary>
        public static int FileReadException
        {
            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return -7;
                }
                else
                {
                    return -107;
                }
            }
        }

        /// <summary>
        /// ZeroByteFile length
        /// </summary>
        public static int ZeroByteFileLength
        {
            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return -8;
                }
                else
                {
                    return -108;
                }
            }
        }

        /// <summary>
        /// File reading error
        /// </summary>
        public static int FileReadingError
        {
            // The two ranges stay apart: old codes run from -9 to 4 and new ones from -109 to 104,
            // so apart from 0 and the fixed codes below, a value shows which version produced it.
            get
            {
                if (MainDllUtl.dataModule.ConfigData.InternalOBVARIXVer <= 1)
                {
                    return -9;
                }
                else
                {
                    return -109;
                }
            }
        }
        /// <summary>
        /// This returns -1100 whatever the version, below every version-dependent code, so it never
        /// collides with them.
        /// </summary>
        public static int ErrorReadingParameterString
        {
            get
            {
                return -1100;
            }
        }

        /// <summary>
        /// Fixed at -1101, next to the other parameter string code.
        /// </summary>
        public static int EmptyParameterString
        {
            get
            {
                return -1101;
            }
        }
        /// <summary>
        /// Fixed at -1102; like the two codes above it, this getter reads no configuration, so it
        /// can be read before the data module is set up.
        /// </summary>
        public static int ExceptionCreatingXsdPaths
        {
            get
            {
                return -1102;
            }
        }

    }
}
