using System;
using System.Windows.Forms;

namespace Viewer
{
    /// <summary>
    /// Lets a raw window handle act as the owner, so dialogs can be shown modally over a window
    /// this code has no control object for.
    /// </summary>
    public class ParentWndWrapper : IWin32Window
    {
        private IntPtr m_Handle;

        /// <summary>
        /// Costruttore con esplicitazione del window handle
        /// (per poter utilizzare messaggi modali anche se non abbiamo il controllo da cui provengono)
        /// </summary>
        /// <param name="pParent">Il window</param>
        public ParentWndWrapper(IntPtr pParent)
        {
            m_Handle = pParent;
        }

        /// <summary>
        /// Ridefinizione della proprietà Handle dell'interfaccia IWin32Window 
        /// </summary>
        public IntPtr Handle
        {
            get
            {
                return m_Handle;
            }
        }
    }
}
