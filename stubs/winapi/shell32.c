/*
 * Stand-in for SHCreateItemFromParsingName of Windows' shell32.dll and the shell item (IShellItem2)
 * it makes, for running the project under Mono on Linux: Mono loads this libshell32.so in place of
 * shell32.dll. The item is a native COM object (IUnknown's three slots, then IShellItem's and
 * IShellItem2's members in their order). It answers one property, the media duration
 * (PKEY_Media_Duration through GetUInt64, in 100-ns units), read from the file with ffprobe
 * (Debian's ffmpeg); a file that ffprobe cannot read as timed media, or reads as a still image,
 * has none, and the call fails with "element not found". Every other member answers E_NOTIMPL.
 * Backslashes in the parsing name are folder separators, as the shell takes them.
 * Not a copy of anything: written from the Windows documentation of these calls.
 */
#include <errno.h>
#include <spawn.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <unistd.h>

extern char **environ;

typedef int32_t HRESULT;
typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;
typedef struct { GUID fmtid; uint32_t pid; } PROPERTYKEY;

#define S_OK 0
#define E_NOTIMPL ((HRESULT)0x80004001)
#define E_NOINTERFACE ((HRESULT)0x80004002)
#define E_POINTER ((HRESULT)0x80004003)
#define E_INVALIDARG ((HRESULT)0x80070057)
#define HR_FILE_NOT_FOUND ((HRESULT)0x80070002) /* HRESULT_FROM_WIN32(ERROR_FILE_NOT_FOUND) */
#define HR_NOT_FOUND ((HRESULT)0x80070490)      /* HRESULT_FROM_WIN32(ERROR_NOT_FOUND) */

static const GUID IID_IUnknown = { 0x00000000, 0x0000, 0x0000, { 0xc0, 0, 0, 0, 0, 0, 0, 0x46 } };
static const GUID IID_IShellItem = { 0x43826d1e, 0xe718, 0x42ee, { 0xbc, 0x55, 0xa1, 0xe2, 0x61, 0xc3, 0x7b, 0xfe } };
static const GUID IID_IShellItem2 = { 0x7e9fb0d3, 0x919f, 0x4307, { 0xab, 0x2e, 0x9b, 0x18, 0x60, 0x31, 0x0c, 0x93 } };
static const PROPERTYKEY PKEY_Media_Duration = { { 0x64440490, 0x4c8b, 0x11d1, { 0x8b, 0x70, 0x08, 0x00, 0x36, 0xb1, 0x1a, 0x03 } }, 3 };

typedef struct { void **vtbl; int refs; char path[]; } item;

static uint32_t AddRef(item *self)
{
    return __atomic_add_fetch(&self->refs, 1, __ATOMIC_SEQ_CST);
}

static uint32_t Release(item *self)
{
    int n = __atomic_sub_fetch(&self->refs, 1, __ATOMIC_SEQ_CST);
    if (n == 0)
        free(self);
    return n;
}

static HRESULT QueryInterface(item *self, const GUID *riid, void **ppv)
{
    if (!ppv)
        return E_POINTER;
    *ppv = NULL;
    if (!riid || (memcmp(riid, &IID_IUnknown, sizeof *riid) && memcmp(riid, &IID_IShellItem, sizeof *riid)
                  && memcmp(riid, &IID_IShellItem2, sizeof *riid)))
        return E_NOINTERFACE;
    AddRef(self);
    *ppv = self;
    return S_OK;
}

static HRESULT NotImplemented(void)
{
    return E_NOTIMPL;
}

/* The file's length in 100-ns units from ffprobe's "format_name=" and "duration=" lines; 0 for none. */
static uint64_t duration(const char *path)
{
    char out[512], *url = malloc(strlen(path) + 6);
    char *argv[] = { "ffprobe", "-v", "error", "-show_entries", "format=format_name,duration", "-of", "default=nw=1", url, NULL };
    int fd[2], status = -1;
    size_t n = 0;
    ssize_t r;
    pid_t pid;
    posix_spawn_file_actions_t fa;
    strcat(strcpy(url, "file:"), path);
    if (pipe(fd)) {
        free(url);
        return 0;
    }
    posix_spawn_file_actions_init(&fa);
    posix_spawn_file_actions_adddup2(&fa, fd[1], 1);
    posix_spawn_file_actions_addopen(&fa, 2, "/dev/null", 1, 0);
    posix_spawn_file_actions_addclose(&fa, fd[0]);
    posix_spawn_file_actions_addclose(&fa, fd[1]);
    int spawned = posix_spawnp(&pid, "ffprobe", &fa, NULL, argv, environ) == 0;
    posix_spawn_file_actions_destroy(&fa);
    close(fd[1]);
    while (spawned && n < sizeof out - 1 && ((r = read(fd[0], out + n, sizeof out - 1 - n)) > 0 || (r < 0 && errno == EINTR)))
        n += r > 0 ? r : 0;
    close(fd[0]);
    while (spawned && waitpid(pid, &status, 0) < 0 && errno == EINTR)
        ; /* Mono's signals may interrupt the waits */
    free(url);
    out[n] = 0;
    char *name = strstr(out, "format_name="), *dur = strstr(out, "duration=");
    if (status != 0 || !name || !dur)
        return 0;
    name += 12;
    size_t len = strcspn(name, "\n");
    if ((len == 6 && !strncmp(name, "image2", 6)) || (len > 5 && !strncmp(name + len - 5, "_pipe", 5)))
        return 0; /* a still image */
    uint64_t t = 0;
    int digits = 0, frac = -1;
    for (const char *p = dur + 9; (*p >= '0' && *p <= '9') || (*p == '.' && frac < 0); p++) {
        if (*p == '.')
            frac = 0;
        else if (frac < 7) {
            t = t * 10 + (*p - '0');
            digits++;
            if (frac >= 0)
                frac++;
        }
    }
    for (frac = frac < 0 ? 0 : frac; digits && frac < 7; frac++)
        t *= 10;
    return t;
}

static HRESULT GetUInt64(item *self, const PROPERTYKEY *key, uint64_t *pull)
{
    if (!key || !pull)
        return E_INVALIDARG;
    *pull = memcmp(key, &PKEY_Media_Duration, sizeof *key) ? 0 : duration(self->path);
    return *pull ? S_OK : HR_NOT_FOUND;
}

/* QueryInterface, AddRef, Release; IShellItem: BindToHandler, GetParent, GetDisplayName, GetAttributes,
 * Compare; IShellItem2: GetPropertyStore, GetPropertyStoreWithCreateObject, GetPropertyStoreForKeys,
 * GetPropertyDescriptionList, Update, GetProperty, GetCLSID, GetFileTime, GetInt32, GetString,
 * GetUInt32, GetUInt64, GetBool. */
static void *vtbl[] = {
    QueryInterface, AddRef, Release,
    NotImplemented, NotImplemented, NotImplemented, NotImplemented, NotImplemented,
    NotImplemented, NotImplemented, NotImplemented, NotImplemented, NotImplemented,
    NotImplemented, NotImplemented, NotImplemented, NotImplemented, NotImplemented,
    NotImplemented, GetUInt64, NotImplemented
};

HRESULT SHCreateItemFromParsingName(const uint16_t *pszPath, void *pbc, const GUID *riid, void **ppv)
{
    if (!ppv)
        return E_POINTER;
    *ppv = NULL;
    if (!pszPath)
        return E_INVALIDARG;
    size_t n = 0;
    while (pszPath[n])
        n++;
    item *it = malloc(sizeof *it + 3 * n + 1); /* UTF-16 to UTF-8: at most 3 bytes a unit */
    char *p = it->path;
    for (size_t i = 0; i < n; i++) {
        uint32_t c = pszPath[i];
        if (c >= 0xd800 && c < 0xdc00 && pszPath[i + 1] >= 0xdc00 && pszPath[i + 1] < 0xe000)
            c = 0x10000 + ((c - 0xd800) << 10) + (pszPath[++i] - 0xdc00);
        if (c == '\\')
            c = '/';
        if (c < 0x80)
            *p++ = c;
        else if (c < 0x800) {
            *p++ = 0xc0 | c >> 6;
            *p++ = 0x80 | (c & 0x3f);
        } else if (c < 0x10000) {
            *p++ = 0xe0 | c >> 12;
            *p++ = 0x80 | (c >> 6 & 0x3f);
            *p++ = 0x80 | (c & 0x3f);
        } else {
            *p++ = 0xf0 | c >> 18;
            *p++ = 0x80 | (c >> 12 & 0x3f);
            *p++ = 0x80 | (c >> 6 & 0x3f);
            *p++ = 0x80 | (c & 0x3f);
        }
    }
    *p = 0;
    struct stat st;
    if (stat(it->path, &st)) {
        free(it);
        return HR_FILE_NOT_FOUND;
    }
    it->vtbl = vtbl;
    it->refs = 1;
    HRESULT hr = QueryInterface(it, riid, ppv);
    Release(it);
    return hr;
}
