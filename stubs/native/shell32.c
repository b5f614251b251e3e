/* Stand-in for shell32.dll's ExtractIconEx (Windows only). There are no Windows icon resources
 * here, so every requested icon is a blank (transparent) one of the standard size: 32x32 large,
 * 16x16 small. Under Mono an icon handle is a GDI+ bitmap, so the blank icons are made through
 * libgdiplus, which Mono's System.Drawing loads anyway. Mapped in by the caller's .dll.config. */
#include <dlfcn.h>
#include <stddef.h>

typedef int (*create_bitmap_t)(int width, int height, int stride, int format, void *scan0, void **bitmap);

static void *blank_icon(int size)
{
    static create_bitmap_t create;
    void *bitmap = NULL, *lib;
    if (!create) {
        lib = dlopen("libgdiplus.so.0", RTLD_LAZY);
        if (!lib) lib = dlopen("libgdiplus.so", RTLD_LAZY);
        if (!lib) return NULL;
        create = (create_bitmap_t)dlsym(lib, "GdipCreateBitmapFromScan0");
        if (!create) return NULL;
    }
    create(size, size, 0, 0x26200A /* PixelFormat32bppARGB */, NULL, &bitmap);
    return bitmap;
}

int ExtractIconEx(const void *file, int index, void **large, void **small, int count)
{
    int i, made = 0;
    (void)file; (void)index;
    for (i = 0; i < count; i++) {
        if (large) large[i] = blank_icon(32);
        if (small) small[i] = blank_icon(16);
        if ((large && large[i]) || (small && small[i])) made++;
    }
    return made;
}
