/* Stand-in for the user32.dll functions that 004's WordController2 calls from its kill thread to
 * close Word's "Show Repairs" dialog, and for DestroyIcon, which 001's iconutil and 002's Util call
 * on the icons from the shell32 stand-in. There are no windows of Word here, so FindWindowA finds
 * none (0, as Windows answers for a window that does not exist); the other two are then never
 * reached, and answer as for no window: SetForegroundWindow fails (0), keybd_event sends nothing.
 * Those icons are GDI+ bitmaps, so DestroyIcon disposes of the bitmap through libgdiplus.
 * Mapped in by the caller's .dll.config. */
#include <dlfcn.h>
#include <stddef.h>

int FindWindowA(const char *class_name, const char *window_name)
{
    (void)class_name;
    (void)window_name;
    return 0;
}

int SetForegroundWindow(int hwnd)
{
    (void)hwnd;
    return 0;
}

void keybd_event(unsigned char vk, unsigned char scan, int flags, int extra_info)
{
    (void)vk;
    (void)scan;
    (void)flags;
    (void)extra_info;
}

int DestroyIcon(void *icon)
{
    static int (*dispose)(void *image);
    void *lib;
    if (!dispose) {
        lib = dlopen("libgdiplus.so.0", RTLD_LAZY);
        if (!lib) lib = dlopen("libgdiplus.so", RTLD_LAZY);
        if (!lib) return 0;
        dispose = (int (*)(void *))dlsym(lib, "GdipDisposeImage");
        if (!dispose) return 0;
    }
    return icon != NULL && dispose(icon) == 0;
}
