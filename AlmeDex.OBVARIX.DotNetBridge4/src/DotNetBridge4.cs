/*
 * Bridges a COM host to the invoice library: the host calls Execute with a numeric action code, a
 * string parameter and a window handle, and gets back an integer. Execute logs the call and, for
 * invoice and order data actions, also logs the parameter. It then dispatches on
 * DotNetBridge4Action to MainDll or DPStdnAlnCfg and returns their result. Initialize and
 * Configure register the bridge as MainDll.CanFire ahead of LibraryInit. FireEvent then raises
 * OnFireEvent, delivered to the host through the IDotNetBridge4Events connection point.
 */
using AlmeDex.OBVARIX.Invoice.DashBoard;
using AlmeDex.OBVARIX.Invoice.DashBoard.StandAlone.Config;
using AlmeDex.OBVARIX.Logger;
using System;
using System.Diagnostics;
using System.Reflection;
using System.Runtime.InteropServices;

namespace AlmeDex.OBVARIX.DotNetBridge4
{
    /** Actions IDs     */
    public enum DotNetBridge4Action
    {
        /// <summary>
        /// These numbers are the actionId values hosts send to Execute, so altering one silently
        /// redirects existing callers. Exit is declared but has no handling branch, so it returns
        /// 0.
        /// </summary>
        Initialize = 0,
        Exit = 1,
        GetVersion = 2,
        Configure = 3,
        GetNumberOfOpenedWindows = 4,
        CloseAllOpenedWindows = 5,
        GetFEPVersion = 6,
        CreateOrAlterTables = 20,
        OpenCompany = 30,
        OpenCompanyCfg = 31,
        NewCompany = 32,
        UserTable = 33,
        ShowMainForm0 = 50,
        ShowMainForm1 = 51,
        ShowMainForm2 = 52,
        ShowMainForm3 = 53,
        ShowMainForm4 = 54,
        ShowMainForm5 = 55,
        ShowNsoDashBoard = 56,
        ShowAutoInvoiceDashBoard = 57,
        CfgFrmConfig = 60,
        CfgFrmResetFE = 61,
        CfgFrmInsXML = 62,
        CfgFrmCheckCasFis = 63,
        CfgFrmInvioCons = 64,
        CfgFrmRiepCons = 65,
        CfgFrmDuplicaTab = 66,
        CfgNSOorder = 67,
        ValidateXML = 100,
        SaveXML = 110,
        ViewXML = 120,
        SaveProt = 130,
        CancelProt = 140,
        RestoreXML = 150,
        ShowSelectInvoiceForm = 160,
        SaveNumOrder = 170,
        CancelProtNSO = 180
    }

    /// <summary>
    /// Outgoing dispatch interface implemented by the host's event sink. Its Guid and DispId 1 are
    /// what COM clients use to locate it and invoke OnFireEvent, so both must stay fixed.
    /// </summary>
    [Guid("1F16E6E3-6540-421F-BD5D-568CC4E8CE9E")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IDotNetBridge4Events
    {
        // Events.
        [DispId(1)] void OnFireEvent(
                [MarshalAs(UnmanagedType.I4)] int eventId,
                [MarshalAs(UnmanagedType.BStr)] String parameter,
                [MarshalAs(UnmanagedType.U4)] uint hwnd);
    }

    /// <summary>
    /// Naming IDotNetBridge4Events as the source interface exposes the OnFireEvent event below to
    /// COM. Interop matches the event to the interface method by name.
    /// </summary>
    [ComSourceInterfaces(typeof(IDotNetBridge4Events))]
    public class DotNetBridge4 : IDotNetBridge4, ICanFire
    {
        // EVENT Implementation
        public event FireEventHandler4 OnFireEvent;

        /// <summary>
        /// The cast from int accepts any value. Ids outside the enum, and defined ids without a
        /// case, end in the default branch with result 0. Every other result is returned unchanged
        /// from the library call, apart from the version and window-count queries computed here.
        /// </summary>
        public int Execute(int actionId, String parameter, UInt32 HWND)
        {
            DotNetBridge4Action action = (DotNetBridge4Action)actionId;
            // Logging happens before dispatch, so the action id is recorded in Trace and DPSLogger
            // even if the handler later throws.
            Trace.WriteLine("["+DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")+"] " + "DotNetBridge4 Execute, actionid: " + actionId);
            DPSLogger.WriteLog(DPSLogger.LogLevel.Info,"Execute, actionid: " +actionId);
            // Only logs, performing no action; the parameter is traced and logged just for the
            // nine invoice and order data actions.
            switch (action)
            {
                case DotNetBridge4Action.ValidateXML:
                case DotNetBridge4Action.SaveXML:
                case DotNetBridge4Action.ViewXML:
                case DotNetBridge4Action.SaveProt:
                case DotNetBridge4Action.CancelProt:
                case DotNetBridge4Action.RestoreXML:
                case DotNetBridge4Action.ShowSelectInvoiceForm:
                case DotNetBridge4Action.SaveNumOrder:
                case DotNetBridge4Action.CancelProtNSO:
                    {
                        // Print all parameters - debug/monitoring purpose
                        Trace.Indent();
                        Trace.WriteLine("Parameter: " + parameter);
                        Trace.Unindent();
                        DPSLogger.WriteLog(DPSLogger.LogLevel.Info, "Parameter: " + parameter);
                    }
                    break;
            }

            // Performs the action; every case returns directly.
            switch (action)
            {
                case DotNetBridge4Action.GetVersion:
                    {
                        FileVersionInfo f = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location);
                        // Encodes major, minor and build as major*10000 + minor*100 + build, for
                        // example 4.2.15 becomes 40215; the revision number is not included.
                        int version = f.FileMajorPart * 10000 + f.FileMinorPart * 100 + f.FileBuildPart;
                        return version;
                    }
                case DotNetBridge4Action.GetFEPVersion:
                    {
                        // The FEP version is fetched three times: once for the trace, once for the
                        // log and once for the result.
                        Trace.WriteLine("["+DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss.fff")+"] " + "DotNetBridge4 FEP version number: " + FEP.DPFEPlibrary.GetVersionNumber().ToString());
                        DPSLogger.WriteLog(DPSLogger.LogLevel.Info,"FEP version number: "+FEP.DPFEPlibrary.GetVersionNumber().ToString());
                        return FEP.DPFEPlibrary.GetVersionNumber();
                    }
                case DotNetBridge4Action.Initialize:
                    {
                        // Setting CanFire first means LibraryInit runs with the bridge already in
                        // place as the object whose FireEvent raises host events.
                        AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.CanFire = this;
                        return AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.LibraryInit(parameter, false, false, true, false, false);
                    }
                case DotNetBridge4Action.Configure:
                    {
                        AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.CanFire = this;
                        // Identical to Initialize except that LibraryInit receives true for its
                        // first two flags.
                        return AlmeDex.OBVARIX.Invoice.DashBoard.MainDll.LibraryInit(parameter, true, true, true, false, false);
                    }
                case DotNetBridge4Action.CloseAllOpenedWindows:
                    {
                        // Only calls CloseAllWindowsForm when openForm exists and is non-empty;
                        // the action returns 0 in all cases.
                        if (MainDll.openForm != null && MainDll.openForm.Count > 0)
                        {
                            MainDll.CloseAllWindowsForm();
                        }
                        return 0;
                    }
                case DotNetBridge4Action.GetNumberOfOpenedWindows:
                    {
                        // Returns 0 when openForm is null as well as when it is empty.
                        if (MainDll.openForm != null)
                        {
                            return MainDll.openForm.Count;
                        }
                        return 0;
                    }
                case DotNetBridge4Action.OpenCompany:
                    {
                        // Differs from OpenCompanyCfg only in the final argument, false here and
                        // true there.
                        return DPStdnAlnCfg.ApriDitta(HWND, parameter, false);
                    }
                case DotNetBridge4Action.OpenCompanyCfg:
                    {
                        return DPStdnAlnCfg.ApriDitta(HWND, parameter, true);
                    }
                case DotNetBridge4Action.NewCompany:
                    {
                        return DPStdnAlnCfg.ShowCfgForm(HWND, parameter);
                    }
                case DotNetBridge4Action.UserTable:
                    {
                        return DPStdnAlnCfg.ShowUsersForm(HWND);
                    }
                case DotNetBridge4Action.ShowMainForm0:
                    {
                        return MainDll.ShowMainForm(HWND, 0);
                    }
                case DotNetBridge4Action.ShowMainForm1:
                    {
                        return MainDll.ShowMainForm(HWND, 1);
                    }
                case DotNetBridge4Action.ShowMainForm2:
                    {
                        return MainDll.ShowMainForm(HWND, 2);
                    }
                case DotNetBridge4Action.ShowMainForm3:
                    {
                        return MainDll.ShowMainForm(HWND, 3);
                    }
                case DotNetBridge4Action.ShowMainForm4:
                    {
                        return MainDll.ShowMainForm(HWND, 4);
                    }
                case DotNetBridge4Action.ShowMainForm5:
                    {
                        // ShowMainForm5 maps to mode 6. Mode 5 belongs to CfgFrmResetFE, and modes
                        // 7 and 8 to the NSO and auto-invoice dashboards.
                        return MainDll.ShowMainForm(HWND, 6);
                    }
                case DotNetBridge4Action.ShowNsoDashBoard:
                    {
                        return MainDll.ShowMainForm(HWND, 7);
                    }
                case DotNetBridge4Action.ShowAutoInvoiceDashBoard:
                    {
                        return MainDll.ShowMainForm(HWND, 8);
                    }
                case DotNetBridge4Action.SaveXML:
                    {
                        // SetInvoiceToDB is always called with true as its second argument from
                        // this bridge.
                        return MainDll.SetInvoiceToDB(parameter, true);
                    }
                case DotNetBridge4Action.ViewXML:
                    {
                        return MainDll.ViewXmlFile(parameter, HWND);
                    }
                case DotNetBridge4Action.ValidateXML:
                    {
                        return MainDll.ValidateXML(parameter, HWND);
                    }
                case DotNetBridge4Action.SaveProt:
                    {
                        return MainDll.InvoiceConnect(parameter);
                    }
                case DotNetBridge4Action.CancelProt:
                    {
                        return MainDll.InvoiceDisconnect(parameter);
                    }
                case DotNetBridge4Action.RestoreXML:
                    {
                        return MainDll.InvoiceRestoreFromDB(parameter);
                    }
                case DotNetBridge4Action.ShowSelectInvoiceForm:
                    {
                        return MainDll.InvoiceAssociation(parameter, HWND);
                    }
                case DotNetBridge4Action.SaveNumOrder:
                    {
                        // OrderConnect receives a fixed 0u second argument; HWND is not forwarded.
                        return MainDll.OrderConnect(parameter, 0u);
                    }
                case DotNetBridge4Action.CancelProtNSO:
                    {
                        return MainDll.OrderDisconnect(parameter);
                    }
                case DotNetBridge4Action.CreateOrAlterTables:
                    {
                        return MainDll.UpdateDBRelease(HWND);
                    }
                case DotNetBridge4Action.CfgFrmConfig:
                    {
                        return MainDll.ShowCfg(HWND);
                    }
                case DotNetBridge4Action.CfgFrmResetFE:
                    {
                        // The FE reset is opened through ShowMainForm mode 5 rather than a
                        // dedicated configuration call.
                        return MainDll.ShowMainForm(HWND, 5);
                    }
                case DotNetBridge4Action.CfgFrmInsXML:
                    {
                        return MainDll.ShowXMLImport(HWND);
                    }
                case DotNetBridge4Action.CfgFrmCheckCasFis:
                    {
                        return MainDll.ShowCheckInvoicesList(HWND);
                    }
                case DotNetBridge4Action.CfgFrmInvioCons:
                    {
                        return MainDll.DoInvoiceStorageVH(HWND);
                    }
                case DotNetBridge4Action.CfgFrmRiepCons:
                    {
                        return MainDll.DoShowSummaryStorageVH(HWND);
                    }
                case DotNetBridge4Action.CfgFrmDuplicaTab:
                    {
                        return MainDll.FEPDataBaseDuplication(HWND);
                    }
                case DotNetBridge4Action.CfgNSOorder:
                    {
                        return MainDll.ShowCfgNSO(HWND);
                    }
                default:
                    // Every unhandled id, Exit included, yields 0, which CloseAllOpenedWindows
                    // also returns, so a caller cannot detect an unsupported action from the
                    // result.
                    return 0;
            }
        }

        /// <summary>
        /// Matches the parameters of IDotNetBridge4Events.OnFireEvent so COM can route the event to
        /// the host sink.
        /// </summary>
        public delegate void FireEventHandler4(int eventId, string parameter, UInt32 hwnd);

        /// <summary>
        /// Raises OnFireEvent and returns 0, or returns -1 without raising anything if no handler
        /// is attached. Handlers run synchronously, and any exception they throw reaches the
        /// caller.
        /// </summary>
        public int FireEvent(int eventId, String parameter, UInt32 hwnd)
        {
            if (this.OnFireEvent != null)
            {
                // Logging sits inside the handler check, so events that nobody receives are not
                // logged.
                Trace.WriteLine("DotNetBridge4.FireEvent: id=" + eventId + " param=" + parameter);
                DPSLogger.WriteLog(DPSLogger.LogLevel.Info,"EventId: "+ eventId + " Param: "+ parameter);
                this.OnFireEvent(eventId, parameter, hwnd);
                return 0;
            }
            else
                return -1;
        }
    }
}
