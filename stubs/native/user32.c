/*
 * Stand-in for the Windows user32.dll functions the tray program calls (DefaultMailAlert.vb,
 * AttachmentBasket.vb), for Mono on Linux: Mono maps "user32.dll" to libuser32.so in the
 * program's folder.
 *
 * SendMessage: the only message sent is BCM_SETSHIELD (the administrator shield on a
 * button), which has no meaning on X11; it answers 0 and does nothing.
 * DestroyIcon: frees an icon handle from the shell32 stand-in's SHGetFileInfo, which under
 * Mono is a libgdiplus image.
 */
#include <dlfcn.h>
#include <stddef.h>
#include <stdint.h>

uint32_t SendMessage(void *hwnd, uint32_t msg, uint32_t wparam, uint32_t lparam)
{
    (void)hwnd; (void)msg; (void)wparam; (void)lparam;
    return 0;
}

int DestroyIcon(void *icon)
{
    void *gdip = dlopen("libgdiplus.so.0", RTLD_NOW | RTLD_GLOBAL);
    int (*dispose)(void *) = gdip ? (int (*)(void *))dlsym(gdip, "GdipDisposeImage") : NULL;
    return icon && dispose && dispose(icon) == 0;
}
