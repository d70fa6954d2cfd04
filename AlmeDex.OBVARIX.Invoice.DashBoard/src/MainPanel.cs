/*
 * A DevExpress panel that delays its base size-change handling until the message loop runs again.
 */
using DevExpress.XtraEditors;
using System;
using System.Windows.Forms;

namespace AlmeDex.OBVARIX.Invoice.DashBoard
{
    public class MainPanel : PanelControl
    {
        protected override void OnSizeChanged(EventArgs ea)
        {
            // Reading Handle creates the window handle if needed, since BeginInvoke needs one to
            // queue the call.
            IntPtr ptr = this.Handle;
            this.BeginInvoke(new MethodInvoker(() => base.OnSizeChanged(ea)));
        }
    }
}
