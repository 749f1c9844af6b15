/* Stand-in for user32's keybd_event, which Windows has and this machine hasn't. Built as
   libuser32.so beside Scanner-2-Keyboard.exe, it types each virtual key into the X display named
   by DISPLAY through the XTest extension. Only the keys that the program sends are mapped. */
#include <X11/Xlib.h>
#include <X11/keysym.h>
#include <X11/extensions/XTest.h>

#define KEYEVENTF_KEYUP 2

static KeySym keysym_of(unsigned char vk)
{
    if (vk >= '0' && vk <= '9') return XK_0 + (vk - '0');
    if (vk >= 'A' && vk <= 'Z') return XK_a + (vk - 'A');
    switch (vk) {
    case 13: return XK_Return;
    case 16: return XK_Shift_L;
    case 0xBB: return XK_equal;
    case 0xBD: return XK_minus;
    }
    return NoSymbol;
}

int keybd_event(unsigned char bVk, unsigned char bScan, int dwFlags, int dwExtraInfo)
{
    static Display *display;
    KeySym keysym = keysym_of(bVk);
    if (keysym == NoSymbol) return 0;
    if (!display && !(display = XOpenDisplay(NULL))) return 0;
    XTestFakeKeyEvent(display, XKeysymToKeycode(display, keysym), !(dwFlags & KEYEVENTF_KEYUP), CurrentTime);
    XFlush(display);
    return 0;
}
