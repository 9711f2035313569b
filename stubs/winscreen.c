/* Stand-in for the Windows screen calls of the host (User32.dll GetDC and ReleaseDC, gdi32.dll
   GetDeviceCaps), which Mono cannot reach: one screen of 96 pixels per logical inch.
   LMAccordion.dll.config maps both DLL names to this library. */
#define LOGPIXELSY 90

int GetDC(void *hwnd) { (void)hwnd; return 1; }

int ReleaseDC(void *hwnd, void *hdc) { (void)hwnd; (void)hdc; return 1; }

int GetDeviceCaps(void *hdc, int index) { (void)hdc; return index == LOGPIXELSY ? 96 : 0; }
