/* Stand-in for the Windows user interface library user32.dll (not to be had here), holding
 * only the functions that the program's jobs reach and Mono lacks. The windows are Mono's
 * (Windows Forms drawn on X11 by Mono itself), which has no system menu, no taskbar button to
 * flash and no other process's windows to fetch from here, so these do plainly nothing and answer
 * as Windows does where the thing is missing:
 *   FlashWindowEx                - no flashing; "was not active" (FALSE),
 *   GetSystemMenu                - no system menu: NULL,
 *   GetMenuItemCount             - of no menu: -1,
 *   RemoveMenu                   - nothing removed: FALSE,
 *   DrawMenuBar                  - nothing to redraw: TRUE,
 *   SetForegroundWindow          - Mono itself activates the owner when a modal dialog closes,
 *                                  which is when the program calls it: TRUE,
 *   GetDesktopWindow, GetDC, ReleaseDC - a token desktop window and screen device context, whose
 *                                  only use is the stand-in GetDeviceCaps (gdi32.c),
 *   DestroyIcon                  - an icon handle of the stand-in shell32 (shell32.c) is a
 *                                  libgdiplus bitmap, so it is freed as one. */
#define DESKTOP_WINDOW ((void *)0x10010)
#define SCREEN_DC ((void *)0x1001)

int FlashWindowEx(void *pfwi) { (void)pfwi; return 0; }

void *GetSystemMenu(void *hWnd, int bRevert) { (void)hWnd; (void)bRevert; return 0; }

int GetMenuItemCount(void *hMenu) { (void)hMenu; return -1; }

int RemoveMenu(void *hMenu, unsigned int uPosition, unsigned int uFlags)
{
    (void)hMenu; (void)uPosition; (void)uFlags;
    return 0;
}

int DrawMenuBar(void *hWnd) { (void)hWnd; return 1; }

int SetForegroundWindow(void *hWnd) { (void)hWnd; return 1; }

void *GetDesktopWindow(void) { return DESKTOP_WINDOW; }

void *GetDC(void *hWnd) { (void)hWnd; return SCREEN_DC; }

int ReleaseDC(void *hWnd, void *hDC) { (void)hWnd; return hDC == SCREEN_DC; }

int GdipDisposeImage(void *image); /* libgdiplus (linked) */

int DestroyIcon(void *hIcon) { return hIcon != 0 && GdipDisposeImage(hIcon) == 0; }
