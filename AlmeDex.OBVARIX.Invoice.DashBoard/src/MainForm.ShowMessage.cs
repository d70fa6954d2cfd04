/*
 * Part of the main ribbon form that shows a titled message box by kind and releases the form's
 * components on disposal.
 */
using System;
using System.Windows.Forms;

using DevExpress.XtraBars;
using DevExpress.XtraPdfViewer;
using DevExpress.XtraEditors;
using DevExpress.XtraRichEdit.API.Native;
using DevExpress.XtraPrinting;

namespace AlmeDex.OBVARIX.Invoice.DashBoard  {
  public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm {
    #region Error message
    public void ShowMessage(Int32 type, string message) {

      // Type 0 shows a plain message, 1 a question and 2 an error, all with the same caption.
      switch (type) {
        case 0:
          WinControls.WinControl.DPMessage(message, "Fattura Elettronica Pro");
          break;
        case 1:
          WinControls.WinControl.DPAskMessage(message, "Fattura Elettronica Pro");
          break;
        case 2:
          WinControls.WinControl.DPErrorMessage(message, "Fattura Elettronica Pro");
          break;

        // Any other type value, such as 5 or -1, falls back to the plain message of case 0.
        default:
          WinControls.WinControl.DPMessage(message, "Fattura Elettronica Pro");
          break;
      }
    }
    #endregion

    protected override void Dispose(bool disposing) {
      // Components are released only on an explicit dispose and only if they exist; the base class
      // then finishes disposal.
      if (disposing && (components != null)) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }
  }
}
