/* Stand-in for Windows' User32.dll on Mono: the hotkey calls the program makes, answering success.
   Built as User32.dll next to QuavaVan.exe; the hotkeys themselves are not delivered by X11. */
int RegisterHotKey(void *hwnd, int id, int fsModifiers, int vk) { return 1; }
int UnregisterHotKey(void *hwnd, int id) { return 1; }
