/* Stand-in for the two Windows calls fe_pdv (011, Motore.vb) declares from user32.dll and kernel32.dll,
 * which Linux does not have. 011's fepdv.vbproj builds it with gcc into libwin32console.so, and
 * fe_pdv.exe.config (App.config) maps both DLL names to it with a Mono dllmap, so the Declare lines
 * stay as written. Under Mono on Linux a console program has no console window: GetConsoleWindow
 * answers NULL, as Windows does for a process without one, and ShowWindow on that handle changes
 * nothing and answers FALSE (the window was not visible before). */
#include <stdint.h>

intptr_t GetConsoleWindow(void) { return 0; }

int ShowWindow(intptr_t hWnd, int nCmdShow) { (void)hWnd; (void)nCmdShow; return 0; }
