/*
 * Declares Execute: action code, parameter and window handle in, integer out.
 */
using System;

namespace AlmeDex.OBVARIX.DotNetBridge4
{
    public interface IDotNetBridge4
    {
        int Execute(Int32 eventId, String parameter, UInt32 hwnd);
    }
}
