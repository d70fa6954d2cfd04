/* Stand-in for the three gdi32 calls that 014 Viewer's DPSExceptDlgEx makes to read the screen's DPI, for Mono on
 * Linux. 014's Viewer.csproj builds it with gcc into libgdi32stub.so, which Viewer.dll.config maps "Gdi32.dll" to,
 * so the DllImport lines stay as written.
 * There is one display: CreateDC answers a handle to it (any name). GetDeviceCaps answers the display's logical
 * pixels per inch, LOGPIXELSX (88) and LOGPIXELSY (90): 96, the resolution Mono's WinForms lays windows out at;
 * other capabilities answer 0. DeleteDC has nothing to free and answers TRUE. */
#include <stdint.h>

#define LOGPIXELSX 88
#define LOGPIXELSY 90

intptr_t CreateDC(const char *driver, const char *device, const char *output, const void *devMode)
{
    (void)driver; (void)device; (void)output; (void)devMode;
    return 1;
}

int GetDeviceCaps(intptr_t hdc, int index)
{
    return hdc != 0 && (index == LOGPIXELSX || index == LOGPIXELSY) ? 96 : 0;
}

int DeleteDC(intptr_t hdc)
{
    (void)hdc;
    return 1;
}
