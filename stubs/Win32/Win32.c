/* Stand-in for the Windows calls the suite makes under Mono (the CAD host's window and the Windows shell are
 * not rebuilt): user32's SetFocus and PostMessageA, shell32's SHChangeNotify. They do nothing and report
 * success. build-and-test.sh builds this file into bin/ as libuser32.so and libshell32.so, where Mono finds
 * them for `Declare ... Lib "user32"` and `DllImport("shell32.dll")`. */
int SetFocus(int hWnd) { return hWnd; }
int PostMessageA(int hWnd, int wMsg, int wParam, int lParam) { return 1; }
void SHChangeNotify(int wEventId, int uFlags, int dwItem1, int dwItem2) { }
