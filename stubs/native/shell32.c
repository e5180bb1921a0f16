/*
 * Stand-in for the Windows shell32.dll functions the tray program calls (Main.vb,
 * AttachmentBasket.vb), for Mono on Linux: Mono maps DllImport "shell32.dll" / "shell32"
 * to libshell32.so in the program's folder. Mono passes CharSet.Auto strings as UTF-8.
 *
 * SHGetSpecialFolderPath: CSIDL_APPDATA answers the folder Mono's
 *   Environment.GetFolderPath(ApplicationData) answers ($XDG_CONFIG_HOME, else $HOME/.config).
 * SHGetFileInfo: with SHGFI_ICON answers an icon handle. Under Mono an HICON is a libgdiplus
 *   image (Icon.FromHandle clones it with GdipCreateBitmapFromHICON), so this makes a small
 *   page-shaped bitmap whose colour comes from the file's extension.
 */
#include <ctype.h>
#include <dlfcn.h>
#include <pwd.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

#define CSIDL_APPDATA 0x1A
#define CSIDL_WINDOWS 0x24
#define SHGFI_ICON 0x100
#define SHGFI_SMALLICON 0x1
#define PATH_BUFFER 255 /* the callers pass a StringBuilder of 255 */

typedef struct {
    void *hIcon;
    int32_t iIcon;
    int32_t dwAttributes;
    char szDisplayName[260]; /* MAX_PATH characters, UTF-8 under Mono */
    char szTypeName[80];
} SHFILEINFO;

static const char *home_dir(void)
{
    const char *home = getenv("HOME");
    if (home && *home)
        return home;
    struct passwd *pw = getpwuid(getuid());
    return pw ? pw->pw_dir : "/tmp";
}

int SHGetSpecialFolderPath(int hwndOwner, char *path, int folder, int create)
{
    char buf[4096];
    const char *xdg;
    (void)hwndOwner;
    if (!path)
        return 0;
    path[0] = 0;
    switch (folder) {
    case CSIDL_APPDATA:
        xdg = getenv("XDG_CONFIG_HOME");
        if (xdg && *xdg)
            snprintf(buf, sizeof buf, "%s", xdg);
        else
            snprintf(buf, sizeof buf, "%s/.config", home_dir());
        break;
    case CSIDL_WINDOWS:
        snprintf(buf, sizeof buf, "/usr");
        break;
    default:
        return 0;
    }
    if (create)
        mkdir(buf, 0700);
    if (strlen(buf) >= PATH_BUFFER)
        return 0;
    strcpy(path, buf);
    return 1;
}

/* The libgdiplus functions, found in the copy Mono has loaded already. */
typedef int (*CreateBitmapFn)(int, int, int, int, void *, void **);
typedef int (*SetPixelFn)(void *, int, int, uint32_t);
typedef struct { uint32_t version; void *callback; int suppressThread; int suppressCodecs; } StartupInput;
typedef int (*StartupFn)(uintptr_t *, const StartupInput *, void *);

#define PixelFormat32bppARGB 0x26200A
#define GdiplusNotInitialized 18

static uint32_t shade(uint32_t argb, int percent)
{
    uint32_t r = ((argb >> 16) & 0xFF) * percent / 100;
    uint32_t g = ((argb >> 8) & 0xFF) * percent / 100;
    uint32_t b = (argb & 0xFF) * percent / 100;
    return 0xFF000000u | (r << 16) | (g << 8) | b;
}

/* A colour per extension (the text after the last dot, any case); no extension gives grey. */
static uint32_t colour_for(const char *path)
{
    const char *dot = path ? strrchr(path, '.') : NULL;
    uint32_t h = 5381;
    if (!dot || !dot[1] || strchr(dot, '/') || strchr(dot, '\\'))
        return 0xFFA0A0A0u;
    for (const char *p = dot + 1; *p; p++)
        h = h * 33 + (uint32_t)tolower((unsigned char)*p);
    /* Keep each channel in a middle range so the page stays visible. */
    return 0xFF000000u | ((0x40 + (h & 0x9F)) << 16) | ((0x40 + ((h >> 8) & 0x9F)) << 8) | (0x40 + ((h >> 16) & 0x9F));
}

static void *make_icon(const char *path, int size)
{
    void *gdip = dlopen("libgdiplus.so.0", RTLD_NOW | RTLD_GLOBAL);
    if (!gdip)
        gdip = dlopen("libgdiplus.so", RTLD_NOW | RTLD_GLOBAL);
    if (!gdip)
        return NULL;
    CreateBitmapFn create = (CreateBitmapFn)dlsym(gdip, "GdipCreateBitmapFromScan0");
    SetPixelFn set = (SetPixelFn)dlsym(gdip, "GdipBitmapSetPixel");
    StartupFn startup = (StartupFn)dlsym(gdip, "GdiplusStartup");
    if (!create || !set)
        return NULL;
    void *bmp = NULL;
    int status = create(size, size, 0, PixelFormat32bppARGB, NULL, &bmp);
    if (status == GdiplusNotInitialized && startup) {
        /* Called before System.Drawing started GDI+: start it, as Mono itself would. */
        uintptr_t token;
        StartupInput input = { 1, NULL, 0, 0 };
        startup(&token, &input, NULL);
        status = create(size, size, 0, PixelFormat32bppARGB, NULL, &bmp);
    }
    if (status != 0 || !bmp)
        return NULL;

    /* A page with a folded top-right corner: coloured body, darker outline, clear around it. */
    uint32_t body = colour_for(path), edge = shade(body, 60);
    int left = size / 8, right = size - 1 - size / 8, top = 0, bottom = size - 1, fold = size / 4;
    for (int y = 0; y < size; y++) {
        for (int x = 0; x < size; x++) {
            uint32_t c = 0x00000000u;
            int inside = x >= left && x <= right && y >= top && y <= bottom && (x - (right - fold)) <= y;
            if (inside) {
                int border = x == left || x == right || y == top || y == bottom || (x - (right - fold)) == y;
                c = border ? edge : body;
            }
            set(bmp, x, y, c);
        }
    }
    return bmp;
}

int SHGetFileInfo(const char *path, int attributes, SHFILEINFO *info, int size, int flags)
{
    (void)attributes;
    if (!info || size < (int)sizeof(SHFILEINFO))
        return 0;
    info->hIcon = NULL;
    info->iIcon = 0;
    info->dwAttributes = 0;
    info->szDisplayName[0] = 0;
    info->szTypeName[0] = 0;
    if (flags & SHGFI_ICON) {
        info->hIcon = make_icon(path, (flags & SHGFI_SMALLICON) ? 16 : 32);
        return info->hIcon != NULL;
    }
    return 1;
}
