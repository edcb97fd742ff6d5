/*
 * Stand-in for DeleteObject of Windows' gdi32.dll, for running the project under Mono on Linux
 * (a dllmap sends gdi32.dll here; Mono's own map sends it to libgdiplus). Under Mono the HBITMAP
 * that Bitmap.GetHbitmap returns is a libgdiplus image, the only GDI object the project deletes,
 * so deleting it disposes that image.
 */
#include <dlfcn.h>

int DeleteObject(void *hObject)
{
    static int (*dispose)(void *);
    if (!dispose) {
        void *gdiplus = dlopen("libgdiplus.so.0", RTLD_NOW);
        dispose = gdiplus ? (int (*)(void *))dlsym(gdiplus, "GdipDisposeImage") : 0;
    }
    return hObject && dispose && dispose(hObject) == 0;
}
