/* Stand-in for the user32.dll functions that 004's WordController2 calls from its kill thread to
 * close Word's "Show Repairs" dialog. There are no windows of Word here, so FindWindowA finds
 * none (0, as Windows answers for a window that does not exist); the other two are then never
 * reached, and answer as for no window: SetForegroundWindow fails (0), keybd_event sends nothing.
 * Mapped in by the caller's .dll.config. */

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
