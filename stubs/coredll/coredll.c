/* Stand-in for keybd_event of Windows CE's coredll.dll, which CalsaVex's SendKeys declares: Mono
 * finds this library as libcoredll.so beside the program. Each call presses or releases the key
 * through X11's XTest, so that the key reaches the focused box as a typed key does. */
#include <X11/Xlib.h>
#include <X11/keysym.h>
#include <X11/extensions/XTest.h>

#define KEYEVENTF_KEYUP 0x2

static Display *display;

/* The X key for a Windows virtual-key code: letters are their lower-case key (Shift makes capitals). */
static KeySym keysym_of(unsigned char vk)
{
    switch (vk) {
    case 0x08: return XK_BackSpace;
    case 0x10: return XK_Shift_L;
    case 0x6E: return XK_KP_Decimal;
    }
    if (vk >= 'A' && vk <= 'Z') return vk + ('a' - 'A');
    return vk;
}

void keybd_event(unsigned char vk, unsigned char scan, int flags, int extra)
{
    KeyCode code;
    (void)scan; (void)extra;
    if (!display && !(display = XOpenDisplay(NULL))) return;
    code = XKeysymToKeycode(display, keysym_of(vk));
    if (!code) return;
    XTestFakeKeyEvent(display, code, !(flags & KEYEVENTF_KEYUP), CurrentTime);
    XFlush(display);
}
