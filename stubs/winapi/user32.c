/*
 * Stand-in for the display functions of Windows' user32.dll (the display driver's side), for
 * running the project under Mono on Linux: Mono loads this libuser32.so in place of user32.dll.
 * It reports this machine's X screens or Xinerama heads (one display each; a plain 1280x1024x24 display when no X
 * server answers) and the further monitors named in WINAPI_DISPLAYS ("1920x1080x32,1280x1024x24"),
 * side by side, the first one primary at 0,0. Each display offers a few common sizes at 16 and
 * 32 bits (and its own size and depth) at 50 and 60 Hz. ChangeDisplaySettingsExA keeps what it
 * applies in memory (current and stored settings, as Windows keeps them in the registry), so the
 * next enumeration shows it; it refuses a mode that the display does not list.
 * Not a copy of anything: written from the Windows documentation of these calls.
 */
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define DM_POSITION 0x20
#define DM_BITSPERPEL 0x40000
#define DM_PELSWIDTH 0x80000
#define DM_PELSHEIGHT 0x100000
#define DM_DISPLAYFREQUENCY 0x400000
#define ENUM_CURRENT_SETTINGS (-1)
#define ENUM_REGISTRY_SETTINGS (-2)
#define CDS_UPDATEREGISTRY 0x1
#define CDS_TEST 0x2
#define CDS_SET_PRIMARY 0x10
#define CDS_NORESET 0x10000000
#define DISP_CHANGE_SUCCESSFUL 0
#define DISP_CHANGE_FAILED (-1)
#define DISP_CHANGE_BADMODE (-2)
#define DISP_CHANGE_BADFLAGS (-4)
#define DISP_CHANGE_BADPARAM (-5)
#define DISPLAY_DEVICE_ATTACHED_TO_DESKTOP 0x1
#define DISPLAY_DEVICE_PRIMARY_DEVICE 0x4
#define DISPLAY_DEVICE_ACTIVE 0x1
#define DISPLAY_DEVICE_ATTACHED 0x2

typedef struct {
    char dmDeviceName[32];
    unsigned short dmSpecVersion, dmDriverVersion, dmSize, dmDriverExtra;
    unsigned int dmFields;
    int x, y;
    unsigned int dmDisplayOrientation, dmDisplayFixedOutput;
    short dmColor, dmDuplex, dmYResolution, dmTTOption, dmCollate;
    char dmFormName[32];
    unsigned short dmLogPixels;
    unsigned int dmBitsPerPel, dmPelsWidth, dmPelsHeight, dmDisplayFlags, dmDisplayFrequency;
    unsigned int dmRest[8];
} DEVMODEA;

typedef struct {
    unsigned int cb;
    char DeviceName[32];
    char DeviceString[128];
    unsigned int StateFlags;
    char DeviceID[128];
    char DeviceKey[128];
} DISPLAY_DEVICEA;

typedef struct { int w, h, bpp, freq, x, y, attached, primary; } settings;

#define MAXDEV 8
#define MAXMODES 64
static struct {
    char name[32], monitor[128];
    settings cur, reg;
    int nmodes, modes[MAXMODES][4];
} dev[MAXDEV];
static int ndev = -1;

static void add_mode(int d, int w, int h, int bpp, int freq)
{
    for (int i = 0; i < dev[d].nmodes; i++)
        if (dev[d].modes[i][0] == w && dev[d].modes[i][1] == h && dev[d].modes[i][2] == bpp && dev[d].modes[i][3] == freq)
            return;
    if (dev[d].nmodes < MAXMODES) {
        int *m = dev[d].modes[dev[d].nmodes++];
        m[0] = w; m[1] = h; m[2] = bpp; m[3] = freq;
    }
}

static void add_display(int w, int h, int bpp, const char *monitor)
{
    static const int sizes[][2] = { {1920, 1080}, {1280, 1024}, {1280, 720}, {1024, 768}, {800, 600}, {640, 480} };
    static const int depths[] = { 16, 32 }, freqs[] = { 60, 50 };
    if (ndev >= MAXDEV || w <= 0 || h <= 0 || bpp <= 0)
        return;
    int d = ndev++, x = 0;
    for (int i = 0; i < d; i++)
        x += dev[i].cur.w;
    snprintf(dev[d].name, sizeof dev[d].name, "\\\\.\\DISPLAY%d", d + 1);
    snprintf(dev[d].monitor, sizeof dev[d].monitor, "%s", monitor);
    settings s = { w, h, bpp, 60, x, 0, 1, d == 0 };
    dev[d].cur = dev[d].reg = s;
    for (int f = 0; f < 2; f++) {
        add_mode(d, w, h, bpp, freqs[f]);
        for (int i = 0; i < 6; i++)
            for (int b = 0; b < 2; b++)
                add_mode(d, sizes[i][0], sizes[i][1], depths[b], freqs[f]);
    }
}

typedef struct { int screen; short x, y, w, h; } XINERAMA_SCREEN;

/* libX11 is opened at run time, so no X headers are needed to build this file. */
static void add_x_screens(void)
{
    void *x11 = dlopen("libX11.so.6", RTLD_NOW);
    if (!x11)
        return;
    void *(*open_display)(const char *) = (void *(*)(const char *))dlsym(x11, "XOpenDisplay");
    int (*count)(void *) = (int (*)(void *))dlsym(x11, "XScreenCount");
    int (*width)(void *, int) = (int (*)(void *, int))dlsym(x11, "XDisplayWidth");
    int (*height)(void *, int) = (int (*)(void *, int))dlsym(x11, "XDisplayHeight");
    int (*depth)(void *, int) = (int (*)(void *, int))dlsym(x11, "XDefaultDepth");
    int (*close_display)(void *) = (int (*)(void *))dlsym(x11, "XCloseDisplay");
    void *dpy = open_display && count && width && height && depth && close_display ? open_display(NULL) : NULL;
    if (dpy) {
        /* With Xinerama the X screens make one, and its heads are the monitors, as Mono's
         * Screen.AllScreens lists them (Xvfb puts every head at 0,0: here they stay side by side). */
        void *xin = dlopen("libXinerama.so.1", RTLD_NOW);
        int (*active)(void *) = xin ? (int (*)(void *))dlsym(xin, "XineramaIsActive") : NULL;
        XINERAMA_SCREEN *(*query)(void *, int *) = xin ? (XINERAMA_SCREEN *(*)(void *, int *))dlsym(xin, "XineramaQueryScreens") : NULL;
        int n = 0;
        XINERAMA_SCREEN *head = active && query && active(dpy) ? query(dpy, &n) : NULL;
        if (!head)
            n = count(dpy);
        for (int i = 0; i < n; i++) {
            char monitor[128];
            snprintf(monitor, sizeof monitor, "X screen %s.%d", getenv("DISPLAY") ? getenv("DISPLAY") : "", i);
            if (head)
                add_display(head[i].w, head[i].h, depth(dpy, 0), monitor);
            else
                add_display(width(dpy, i), height(dpy, i), depth(dpy, i), monitor);
        }
        if (head)
            ((int (*)(void *))dlsym(x11, "XFree"))(head);
        close_display(dpy);
        if (xin)
            dlclose(xin);
    }
    dlclose(x11);
}

static void init(void)
{
    if (ndev >= 0)
        return;
    ndev = 0;
    add_x_screens();
    if (ndev == 0)
        add_display(1280, 1024, 24, "Plain display");
    const char *more = getenv("WINAPI_DISPLAYS");
    while (more && *more) {
        int w, h, bpp;
        if (sscanf(more, "%dx%dx%d", &w, &h, &bpp) == 3)
            add_display(w, h, bpp, "Monitor from WINAPI_DISPLAYS");
        more = strchr(more, ',');
        more = more ? more + 1 : NULL;
    }
}

/* A null or empty name means the primary display. */
static int find(const char *name)
{
    init();
    for (int d = 0; d < ndev; d++)
        if (name && *name ? strcasecmp(name, dev[d].name) == 0 : dev[d].cur.primary)
            return d;
    return -1;
}

static int listed(int d, const settings *s)
{
    for (int i = 0; i < dev[d].nmodes; i++)
        if (dev[d].modes[i][0] == s->w && dev[d].modes[i][1] == s->h && dev[d].modes[i][2] == s->bpp && dev[d].modes[i][3] == s->freq)
            return 1;
    return 0;
}

/* lpDevice null: the adapters, one per display; an adapter's name: the monitor on it. */
int EnumDisplayDevicesA(const char *lpDevice, int iDevNum, DISPLAY_DEVICEA *dd, int dwFlags)
{
    init();
    if (!dd || dd->cb < sizeof(DISPLAY_DEVICEA) || iDevNum < 0)
        return 0;
    memset((char *)dd + sizeof dd->cb, 0, sizeof(DISPLAY_DEVICEA) - sizeof dd->cb);
    if (!lpDevice || !*lpDevice) {
        if (iDevNum >= ndev)
            return 0;
        settings *s = &dev[iDevNum].cur;
        snprintf(dd->DeviceName, sizeof dd->DeviceName, "%s", dev[iDevNum].name);
        snprintf(dd->DeviceString, sizeof dd->DeviceString, "Stand-in display adapter");
        dd->StateFlags = (s->attached ? DISPLAY_DEVICE_ATTACHED_TO_DESKTOP : 0) | (s->primary ? DISPLAY_DEVICE_PRIMARY_DEVICE : 0);
        snprintf(dd->DeviceID, sizeof dd->DeviceID, "STANDIN\\ADAPTER%d", iDevNum + 1);
        return 1;
    }
    int d = find(lpDevice);
    if (d < 0 || iDevNum != 0)
        return 0;
    snprintf(dd->DeviceName, sizeof dd->DeviceName, "%s\\Monitor0", dev[d].name);
    snprintf(dd->DeviceString, sizeof dd->DeviceString, "%s", dev[d].monitor);
    dd->StateFlags = dev[d].cur.attached ? DISPLAY_DEVICE_ACTIVE | DISPLAY_DEVICE_ATTACHED : 0;
    snprintf(dd->DeviceID, sizeof dd->DeviceID, "STANDIN\\MONITOR%d", d + 1);
    return 1;
}

/* modeNum: an index into the display's modes, or ENUM_CURRENT_SETTINGS / ENUM_REGISTRY_SETTINGS.
 * A display that is not attached has no current settings. */
int EnumDisplaySettingsA(const char *deviceName, int modeNum, DEVMODEA *dm)
{
    int d = find(deviceName);
    if (d < 0 || !dm || dm->dmSize < sizeof(DEVMODEA))
        return 0;
    settings s = modeNum == ENUM_REGISTRY_SETTINGS ? dev[d].reg : dev[d].cur;
    if (modeNum == ENUM_CURRENT_SETTINGS && !s.attached)
        return 0;
    if (modeNum >= dev[d].nmodes || modeNum < ENUM_REGISTRY_SETTINGS)
        return 0;
    if (modeNum >= 0) {
        s.w = dev[d].modes[modeNum][0];
        s.h = dev[d].modes[modeNum][1];
        s.bpp = dev[d].modes[modeNum][2];
        s.freq = dev[d].modes[modeNum][3];
    }
    unsigned short size = dm->dmSize;
    memset(dm, 0, sizeof(DEVMODEA));
    snprintf(dm->dmDeviceName, sizeof dm->dmDeviceName, "%s", dev[d].name);
    dm->dmSpecVersion = 0x0401;
    dm->dmSize = size;
    dm->dmFields = DM_POSITION | DM_BITSPERPEL | DM_PELSWIDTH | DM_PELSHEIGHT | DM_DISPLAYFREQUENCY;
    dm->x = s.x;
    dm->y = s.y;
    dm->dmBitsPerPel = s.bpp;
    dm->dmPelsWidth = s.w;
    dm->dmPelsHeight = s.h;
    dm->dmDisplayFrequency = s.freq;
    return 1;
}

/* The fields that dmFields names change the stored settings; a width and height of 0 detach the
 * display. No fields (or no DEVMODE) applies the stored settings. CDS_UPDATEREGISTRY stores,
 * CDS_NORESET (only with it) keeps the change from taking effect, CDS_TEST only checks.
 * CDS_SET_PRIMARY makes the display primary when it sits at 0,0, where the primary belongs. */
int ChangeDisplaySettingsExA(const char *name, DEVMODEA *dm, int hwnd, unsigned int flags, int lParam)
{
    int d = find(name);
    if (d < 0 || (dm && dm->dmSize < sizeof(DEVMODEA)))
        return DISP_CHANGE_BADPARAM;
    if ((flags & CDS_NORESET) && !(flags & CDS_UPDATEREGISTRY))
        return DISP_CHANGE_BADFLAGS;
    settings s = dev[d].reg;
    unsigned int fields = dm ? dm->dmFields : 0;
    if (fields & DM_POSITION) {
        s.x = dm->x;
        s.y = dm->y;
    }
    if ((fields & DM_PELSWIDTH) && (fields & DM_PELSHEIGHT) && dm->dmPelsWidth == 0 && dm->dmPelsHeight == 0) {
        if (s.primary)
            return DISP_CHANGE_FAILED;
        s.attached = 0;
    } else if (fields & (DM_PELSWIDTH | DM_PELSHEIGHT | DM_BITSPERPEL | DM_DISPLAYFREQUENCY)) {
        if (fields & DM_PELSWIDTH) s.w = dm->dmPelsWidth;
        if (fields & DM_PELSHEIGHT) s.h = dm->dmPelsHeight;
        if (fields & DM_BITSPERPEL) s.bpp = dm->dmBitsPerPel;
        if (fields & DM_DISPLAYFREQUENCY) s.freq = dm->dmDisplayFrequency;
        if (!listed(d, &s))
            return DISP_CHANGE_BADMODE;
        s.attached = 1;
    }
    if ((flags & CDS_SET_PRIMARY) && s.attached && s.x == 0 && s.y == 0)
        s.primary = 1;
    if (flags & CDS_TEST)
        return DISP_CHANGE_SUCCESSFUL;
    for (int o = 0; o < ndev; o++) {
        if (o == d || !s.primary)
            continue;
        if (flags & CDS_UPDATEREGISTRY)
            dev[o].reg.primary = 0;
        if (!(flags & CDS_NORESET))
            dev[o].cur.primary = 0;
    }
    if (flags & CDS_UPDATEREGISTRY)
        dev[d].reg = s;
    if (!(flags & CDS_NORESET))
        dev[d].cur = s;
    /* The desktop's origin is the primary display's top left corner: the layout moves with it. */
    for (int p = 0; p < ndev; p++) {
        int dx = dev[p].cur.x, dy = dev[p].cur.y;
        if (!dev[p].cur.primary || (dx == 0 && dy == 0))
            continue;
        for (int o = 0; o < ndev; o++) {
            dev[o].cur.x -= dx; dev[o].cur.y -= dy;
            dev[o].reg.x -= dx; dev[o].reg.y -= dy;
        }
    }
    return DISP_CHANGE_SUCCESSFUL;
}
