/* Stand-in for the one call the module makes into Windows' user32.dll: SetForegroundWindow.
   Mono loads libuser32.so from the calling assembly's folder; the window manager here raises
   a newly shown dialog by itself, so the call only reports success. */
int SetForegroundWindow(int hWnd) { return 1; }
