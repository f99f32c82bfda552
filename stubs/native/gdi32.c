/* Stand-in for gdi32.dll's GetDeviceCaps as PRISAREN's Trial and ResponseBox call it: the
 * desktop's size in pixels (DESKTOPHORZRES, DESKTOPVERTRES), read from the X display's
 * default screen. The device context is not looked at. */

#include <X11/Xlib.h>

#define DESKTOPVERTRES 117
#define DESKTOPHORZRES 118

int GetDeviceCaps(void *hdc, int nIndex)
{
    Display *display;
    int value;
    (void)hdc;
    if (nIndex != DESKTOPHORZRES && nIndex != DESKTOPVERTRES)
        return 0;
    display = XOpenDisplay(NULL);
    if (!display)
        return 0;
    if (nIndex == DESKTOPHORZRES)
        value = DisplayWidth(display, DefaultScreen(display));
    else
        value = DisplayHeight(display, DefaultScreen(display));
    XCloseDisplay(display);
    return value;
}
