/*
 * Stand-in for the Windows user32.dll function the tray program calls (DefaultMailAlert.vb),
 * for Mono on Linux: Mono maps "user32.dll" to libuser32.so in the program's folder.
 *
 * SendMessage: the only message sent is BCM_SETSHIELD (the administrator shield on a
 * button), which has no meaning on X11; it answers 0 and does nothing.
 */
#include <stdint.h>

uint32_t SendMessage(void *hwnd, uint32_t msg, uint32_t wparam, uint32_t lparam)
{
    (void)hwnd; (void)msg; (void)wparam; (void)lparam;
    return 0;
}
