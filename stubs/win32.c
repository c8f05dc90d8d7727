/* A stand-in for the parts of Windows' user32.dll, gdi32.dll and kernel32.dll that the library
 * declares, for running it under Mono on X11. It is C because Mono's DllImport resolves only native
 * libraries. It hands drawing on to libgdiplus and windows to Xlib, and holds only entry points that
 * the library declares. A DC is a libgdiplus graphics (what Mono's Graphics.GetHdc returns); a window
 * is an X window id, 0 being the root. */
#include <X11/Xlib.h>
#include <errno.h>
#include <fcntl.h>
#include <stdio.h>
#include <sys/file.h>
#include <sys/statvfs.h>
#include <sys/vfs.h>
#include <time.h>
#include <X11/keysym.h>
#include <fontconfig/fontconfig.h>
#include <math.h>
#include <poll.h>
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

typedef void *HDC;
typedef struct { int left, top, right, bottom; } RECT;
typedef struct { int cx, cy; } SIZE;
typedef struct { int x, y, width, height; } Rect;
typedef struct { float x, y, width, height; } RectF;
typedef struct { uint32_t version; void *callback; int no_thread, no_codecs; } StartupInput;

/* libgdiplus */
int GdiplusStartup(uintptr_t *token, const StartupInput *input, void *output);
int GdipCreateFromXDrawable_linux(Drawable d, Display *dpy, HDC *graphics);
int GdipCreateFromHDC(HDC hdc, HDC *graphics);
int GdipDeleteGraphics(HDC graphics);
int GdipGetVisibleClipBounds(HDC graphics, RectF *rect);
int GdipCreateSolidFill(uint32_t argb, void **brush);
int GdipDeleteBrush(void *brush);
int GdipFillRectangleI(HDC graphics, void *brush, int x, int y, int width, int height);
int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, void *scan0, void **bitmap);
int GdipGetImageGraphicsContext(void *image, HDC *graphics);
int GdipBitmapGetPixel(void *bitmap, int x, int y, uint32_t *argb);
int GdipDisposeImage(void *image);
int GdipSetClipRectI(HDC graphics, int x, int y, int width, int height, int mode);
int GdipSetClipRegion(HDC graphics, void *region, int mode);
int GdipCreateRegionRectI(const Rect *rect, void **region);
int GdipCloneRegion(void *region, void **clone);
int GdipIsEmptyRegion(void *region, HDC graphics, int *empty);
int GdipFillRegion(HDC graphics, void *brush, void *region);
int GdipDeleteRegion(void *region);
int GdipStringFormatGetGenericTypographic(void **format);
int GdipCloneStringFormat(void *format, void **clone);
int GdipSetStringFormatFlags(void *format, int flags);
int GdipSetStringFormatAlign(void *format, int align);
int GdipSetStringFormatLineAlign(void *format, int align);
int GdipSetStringFormatTrimming(void *format, int trimming);
int GdipDeleteStringFormat(void *format);
int GdipMeasureString(HDC graphics, const uint16_t *text, int length, void *font, const RectF *layout, void *format,
                      RectF *box, int *fitted, int *lines);
int GdipDrawString(HDC graphics, const uint16_t *text, int length, void *font, const RectF *layout, void *format, void *brush);
int BitBlt(HDC dest, int x, int y, int width, int height, HDC src, int xsrc, int ysrc, uint32_t rop);

/* glib */
uint16_t *g_utf8_to_utf16(const char *str, long len, long *read, long *written, void **error);
void g_free(void *mem);

#define SRCCOPY 0xCC0020
#define ETO_OPAQUE 2
#define ETO_CLIPPED 4
#define DT_CENTER 1
#define DT_RIGHT 2
#define DT_VCENTER 4
#define DT_BOTTOM 8
#define DT_WORDBREAK 0x10
#define DT_SINGLELINE 0x20
#define DT_NOCLIP 0x100
#define DT_CALCRECT 0x400
#define DT_END_ELLIPSIS 0x8000
#define ARGB32 0x26200A
#define CLR_INVALID 0xFFFFFFFFu
#define WM_HOTKEY 0x312
#define WM_PRINTCLIENT 0x317

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Display *dpy;
static int x_error;

static Display *display(void)
{
    if (!dpy) {
        uintptr_t token;
        StartupInput input = { 1, NULL, 0, 0 };
        dpy = XOpenDisplay(NULL);
        GdiplusStartup(&token, &input, NULL);
    }
    return dpy;
}

static Window window(unsigned long hwnd) { return hwnd ? hwnd : DefaultRootWindow(display()); }

/* What the stand-in keeps per DC: the selected font, the text colour (a COLORREF), the background
 * mode and the clip region; the window of one that GetDC made, the bitmap of a memory DC. */
typedef struct dc { HDC hdc; void *font; uint32_t color; int bkmode; void *clip; Window window; void *bitmap; struct dc *next; } dc;
static dc *dcs;

static dc *dc_of(HDC hdc)
{
    dc *d = dcs;
    while (d && d->hdc != hdc)
        d = d->next;
    if (!d) {
        d = calloc(1, sizeof *d);
        d->hdc = hdc;
        d->bkmode = 2;
        d->next = dcs;
        dcs = d;
    }
    return d;
}

static void forget_dc(HDC hdc)
{
    for (dc **p = &dcs; *p; p = &(*p)->next)
        if ((*p)->hdc == hdc) {
            dc *d = *p;
            *p = d->next;
            if (d->clip)
                GdipDeleteRegion(d->clip);
            free(d);
            return;
        }
}

/* An X error on a bad window is noted instead of ending the process. */
static int note_error(Display *d, XErrorEvent *e) { x_error = e->error_code; return 0; }

static int window_attributes(Window w, XWindowAttributes *a)
{
    XErrorHandler old = XSetErrorHandler(note_error);
    x_error = 0;
    int ok = XGetWindowAttributes(display(), w, a) && !x_error;
    XSetErrorHandler(old);
    return ok;
}

static uint32_t argb(uint32_t colorref)
{
    return 0xFF000000u | (colorref & 0xFF) << 16 | (colorref & 0xFF00) | (colorref >> 16 & 0xFF);
}

/* A new graphics that draws on what the DC draws on, within the DC's clip region. */
static HDC draw_on(HDC hdc)
{
    HDC g;
    if (GdipCreateFromHDC(hdc, &g))
        return NULL;
    if (dc_of(hdc)->clip)
        GdipSetClipRegion(g, dc_of(hdc)->clip, 0);
    return g;
}

static void drawn(HDC g)
{
    GdipDeleteGraphics(g);
    if (dpy)
        XFlush(dpy);
}

static void fill(HDC g, uint32_t color, int x, int y, int width, int height)
{
    void *brush;
    GdipCreateSolidFill(color, &brush);
    GdipFillRectangleI(g, brush, x, y, width, height);
    GdipDeleteBrush(brush);
}

static uint16_t *utf16(const char *str, int len, int *n)
{
    long written = 0;
    uint16_t *text = g_utf8_to_utf16(str ? str : "", -1, NULL, &written, NULL);
    *n = len >= 0 && len < written ? len : written;
    return text;
}

/* user32 */

unsigned long GetDesktopWindow(void) { return DefaultRootWindow(display()); }

HDC GetDC(unsigned long hwnd)
{
    HDC g = NULL;
    if (!GdipCreateFromXDrawable_linux(window(hwnd), display(), &g))
        dc_of(g)->window = window(hwnd);
    return g;
}

int ReleaseDC(unsigned long hwnd, HDC hdc)
{
    forget_dc(hdc);
    GdipDeleteGraphics(hdc);
    XFlush(display());
    return 1;
}

int GetWindowRect(unsigned long hwnd, RECT *rect)
{
    XWindowAttributes a;
    Window child;
    if (!window_attributes(window(hwnd), &a))
        return 0;
    XTranslateCoordinates(dpy, window(hwnd), a.root, 0, 0, &rect->left, &rect->top, &child);
    rect->right = rect->left + a.width;
    rect->bottom = rect->top + a.height;
    return 1;
}

int InvalidateRect(unsigned long hwnd, void *rect, int erase)
{
    XWindowAttributes a;
    if (!window_attributes(window(hwnd), &a))
        return 0;
    XClearArea(dpy, window(hwnd), 0, 0, 0, 0, True);
    XFlush(dpy);
    return 1;
}

int PrintWindow(unsigned long hwnd, HDC hdc, int flags)
{
    XWindowAttributes a;
    HDC src;
    if (!window_attributes(window(hwnd), &a) || GdipCreateFromXDrawable_linux(window(hwnd), dpy, &src))
        return 0;
    BitBlt(hdc, 0, 0, a.width, a.height, src, 0, 0, SRCCOPY);
    GdipDeleteGraphics(src);
    return 1;
}

int SendMessage(unsigned long hwnd, int msg, HDC wparam, int lparam)
{
    return msg == WM_PRINTCLIENT ? PrintWindow(hwnd, wparam, lparam) : 0;
}

/* Global hotkeys: grabbed on the root window by a thread with its own X connection, each press
 * posted to the window as WM_HOTKEY through Mono's Windows Forms' post-message client message. */
typedef struct hotkey { unsigned long hwnd; int id; unsigned mods; KeyCode key; struct hotkey *next; } hotkey;
static hotkey *hotkeys;
static Display *hotkey_dpy;
static const unsigned lock_masks[] = { 0, LockMask, Mod2Mask, LockMask | Mod2Mask };

static void *hotkey_thread(void *unused)
{
    struct pollfd fd = { ConnectionNumber(hotkey_dpy), POLLIN, 0 };
    for (;;) {
        pthread_mutex_lock(&lock);
        while (XPending(hotkey_dpy)) {
            XEvent e;
            XNextEvent(hotkey_dpy, &e);
            for (hotkey *h = hotkeys; h && e.type == KeyPress; h = h->next)
                if (h->key == e.xkey.keycode && h->mods == (e.xkey.state & ~(LockMask | Mod2Mask))) {
                    XEvent m = { 0 };
                    m.xclient.type = ClientMessage;
                    m.xclient.window = h->hwnd;
                    m.xclient.message_type = XInternAtom(hotkey_dpy, "_SWF_PostMessageAtom", False);
                    m.xclient.format = 32;
                    m.xclient.data.l[0] = h->hwnd;
                    m.xclient.data.l[1] = WM_HOTKEY;
                    m.xclient.data.l[2] = h->id;
                    XSendEvent(hotkey_dpy, h->hwnd, False, NoEventMask, &m);
                }
        }
        XFlush(hotkey_dpy);
        pthread_mutex_unlock(&lock);
        poll(&fd, 1, 50);
    }
    return NULL;
}

static void grab(hotkey *h, int on)
{
    XErrorHandler old = XSetErrorHandler(note_error);
    for (int i = 0; i < 4; i++)
        if (on)
            XGrabKey(hotkey_dpy, h->key, h->mods | lock_masks[i], DefaultRootWindow(hotkey_dpy), False, GrabModeAsync, GrabModeAsync);
        else
            XUngrabKey(hotkey_dpy, h->key, h->mods | lock_masks[i], DefaultRootWindow(hotkey_dpy));
    XSync(hotkey_dpy, False);
    XSetErrorHandler(old);
}

int RegisterHotKey(unsigned long hwnd, int id, int mods, int vk)
{
    KeySym sym = vk >= 'A' && vk <= 'Z' ? XK_a + vk - 'A' : vk >= '0' && vk <= '9' ? XK_0 + vk - '0'
               : vk >= 0x70 && vk <= 0x87 ? XK_F1 + vk - 0x70 : NoSymbol;
    int ok = 0;
    pthread_mutex_lock(&lock);
    if (!hotkey_dpy && (hotkey_dpy = XOpenDisplay(NULL))) {
        pthread_t thread;
        pthread_create(&thread, NULL, hotkey_thread, NULL);
    }
    hotkey *h = calloc(1, sizeof *h);
    h->hwnd = hwnd;
    h->id = id;
    h->mods = (mods & 1 ? Mod1Mask : 0) | (mods & 2 ? ControlMask : 0) | (mods & 4 ? ShiftMask : 0) | (mods & 8 ? Mod4Mask : 0);
    h->key = sym == NoSymbol || !hotkey_dpy ? 0 : XKeysymToKeycode(hotkey_dpy, sym);
    ok = h->key != 0;
    for (hotkey *o = hotkeys; o && ok; o = o->next)
        ok = o->key != h->key || o->mods != h->mods;
    if (ok) {
        x_error = 0;
        grab(h, 1);
        ok = !x_error;
    }
    if (ok) {
        h->next = hotkeys;
        hotkeys = h;
    } else {
        free(h);
    }
    pthread_mutex_unlock(&lock);
    return ok;
}

int UnregisterHotKey(unsigned int hwnd, int id)
{
    int found = 0;
    pthread_mutex_lock(&lock);
    for (hotkey **p = &hotkeys; *p; p = &(*p)->next)
        if ((unsigned int)(*p)->hwnd == hwnd && (*p)->id == id) {
            hotkey *h = *p;
            grab(h, 0);
            *p = h->next;
            free(h);
            found = 1;
            break;
        }
    pthread_mutex_unlock(&lock);
    return found;
}

/* gdi32 */

int SetPixel(HDC hdc, int x, int y, int colorref)
{
    HDC g = draw_on(hdc);
    if (!g)
        return -1;
    fill(g, argb(colorref), x, y, 1, 1);
    drawn(g);
    return colorref;
}

uint32_t GetPixel(HDC hdc, int x, int y)
{
    HDC g, pixel;
    RectF bounds;
    XWindowAttributes a;
    void *bitmap;
    uint32_t c = 0;
    Window w = dc_of(hdc)->window;
    if (w) {
        if (!window_attributes(w, &a))
            return CLR_INVALID;
        bounds = (RectF){ 0, 0, a.width, a.height };
    } else {
        if (GdipCreateFromHDC(hdc, &g))
            return CLR_INVALID;
        GdipGetVisibleClipBounds(g, &bounds);
        GdipDeleteGraphics(g);
    }
    if (x < bounds.x || y < bounds.y || x >= bounds.x + bounds.width || y >= bounds.y + bounds.height)
        return CLR_INVALID;
    GdipCreateBitmapFromScan0(1, 1, 0, ARGB32, NULL, &bitmap);
    GdipGetImageGraphicsContext(bitmap, &pixel);
    BitBlt(pixel, 0, 0, 1, 1, hdc, x, y, SRCCOPY);
    GdipDeleteGraphics(pixel);
    GdipBitmapGetPixel(bitmap, 0, 0, &c);
    GdipDisposeImage(bitmap);
    return (c & 0xFF) << 16 | (c & 0xFF00) | (c >> 16 & 0xFF);
}

/* Objects that the stand-in made: regions, brushes and memory DCs. */
typedef struct object { void *handle; char kind; struct object *next; } object;
static object *objects;

static void *made(void *handle, char kind)
{
    object *o = calloc(1, sizeof *o);
    o->handle = handle;
    o->kind = kind;
    o->next = objects;
    objects = o;
    return handle;
}

int DeleteObject(void *handle)
{
    for (object **p = &objects; *p; p = &(*p)->next)
        if ((*p)->handle == handle) {
            object *o = *p;
            if (o->kind == 'r')
                GdipDeleteRegion(handle);
            else if (o->kind == 'b')
                GdipDeleteBrush(handle);
            else {
                void *bitmap = dc_of(handle)->bitmap;
                forget_dc(handle);
                GdipDeleteGraphics(handle);
                GdipDisposeImage(bitmap);
            }
            *p = o->next;
            free(o);
            break;
        }
    return 1;
}

void *CreateRectRgn(int left, int top, int right, int bottom)
{
    Rect rect = { left, top, right - left, bottom - top };
    void *region = NULL;
    display();
    GdipCreateRegionRectI(&rect, &region);
    return region ? made(region, 'r') : NULL;
}

void *CreateSolidBrush(int colorref)
{
    void *brush = NULL;
    display();
    GdipCreateSolidFill(argb(colorref), &brush);
    return brush ? made(brush, 'b') : NULL;
}

HDC CreateCompatibleDC(HDC hdc)
{
    void *bitmap;
    HDC g;
    display();
    if (GdipCreateBitmapFromScan0(1, 1, 0, ARGB32, NULL, &bitmap))
        return NULL;
    GdipGetImageGraphicsContext(bitmap, &g);
    dc_of(g)->bitmap = bitmap;
    return made(g, 'd');
}

int FillRgn(HDC hdc, void *region, void *brush)
{
    HDC g = draw_on(hdc);
    int ok = g && !GdipFillRegion(g, brush, region);
    if (g)
        drawn(g);
    return ok;
}

int SelectClipRgn(HDC hdc, void *region)
{
    dc *d = dc_of(hdc);
    HDC g;
    int empty = 0;
    if (d->clip)
        GdipDeleteRegion(d->clip);
    d->clip = NULL;
    if (region && !GdipCloneRegion(region, &d->clip) && (g = draw_on(hdc))) {
        GdipIsEmptyRegion(d->clip, g, &empty);
        GdipDeleteGraphics(g);
    }
    return empty ? 1 : 2;
}

int SetBkMode(HDC hdc, int mode)
{
    int old = dc_of(hdc)->bkmode;
    dc_of(hdc)->bkmode = mode;
    return old;
}

int SetTextColor(HDC hdc, int colorref)
{
    int old = dc_of(hdc)->color;
    dc_of(hdc)->color = colorref;
    return old;
}

void *SelectObject(HDC hdc, void *font)
{
    void *old = dc_of(hdc)->font;
    dc_of(hdc)->font = font;
    return old;
}

int GetTextExtentPoint32(HDC hdc, const char *str, int len, SIZE *size)
{
    RectF layout = { 0 }, box = { 0 };
    void *format;
    int n;
    uint16_t *text = utf16(str, len, &n);
    HDC g = draw_on(hdc);
    int ok = g && !GdipStringFormatGetGenericTypographic(&format)
             && !GdipMeasureString(g, text, n, dc_of(hdc)->font, &layout, format, &box, NULL, NULL);
    if (g)
        GdipDeleteGraphics(g);
    g_free(text);
    size->cx = ceilf(box.width);
    size->cy = ceilf(box.height);
    return ok;
}

int ExtTextOut(HDC hdc, int x, int y, int options, RECT *rect, const char *str, int len, void *dx)
{
    RectF at = { x, y, 0, 0 };
    void *format, *brush;
    int n;
    HDC g = draw_on(hdc);
    if (!g)
        return 0;
    if (rect && options & ETO_CLIPPED)
        GdipSetClipRectI(g, rect->left, rect->top, rect->right - rect->left, rect->bottom - rect->top, 1);
    if (rect && options & ETO_OPAQUE)
        fill(g, 0xFFFFFFFF, rect->left, rect->top, rect->right - rect->left, rect->bottom - rect->top);
    uint16_t *text = utf16(str, len, &n);
    GdipStringFormatGetGenericTypographic(&format);
    GdipCreateSolidFill(argb(dc_of(hdc)->color), &brush);
    GdipDrawString(g, text, n, dc_of(hdc)->font, &at, format, brush);
    GdipDeleteBrush(brush);
    g_free(text);
    drawn(g);
    return 1;
}

/* user32's DrawText, through a GDI+ string format made from the flags. */
int DrawText(HDC hdc, const char *str, int len, RECT *rect, int flags)
{
    RectF layout = { rect->left, rect->top, rect->right - rect->left, rect->bottom - rect->top }, box = { 0 };
    void *typographic, *format, *brush;
    int n;
    HDC g = draw_on(hdc);
    if (!g)
        return 0;
    uint16_t *text = utf16(str, len, &n);
    for (int i = 0; i < n && flags & DT_SINGLELINE; i++)
        if (text[i] == '\r' || text[i] == '\n')
            text[i] = ' ';
    GdipStringFormatGetGenericTypographic(&typographic);
    GdipCloneStringFormat(typographic, &format);
    GdipSetStringFormatFlags(format, 0x4 | 0x2000 | (flags & DT_NOCLIP ? 0x4000 : 0) | (flags & DT_WORDBREAK ? 0 : 0x1000));
    GdipSetStringFormatAlign(format, flags & DT_CENTER ? 1 : flags & DT_RIGHT ? 2 : 0);
    GdipSetStringFormatLineAlign(format, flags & DT_VCENTER ? 1 : flags & DT_BOTTOM ? 2 : 0);
    GdipSetStringFormatTrimming(format, flags & DT_END_ELLIPSIS ? 3 : 0);
    if (flags & DT_CALCRECT) {
        layout.width = flags & DT_WORDBREAK ? layout.width : 0;
        layout.height = 0;
    }
    GdipMeasureString(g, text, n, dc_of(hdc)->font, &layout, format, &box, NULL, NULL);
    if (flags & DT_CALCRECT) {
        rect->right = rect->left + ceilf(box.width);
        rect->bottom = rect->top + ceilf(box.height);
    } else {
        GdipCreateSolidFill(argb(dc_of(hdc)->color), &brush);
        GdipDrawString(g, text, n, dc_of(hdc)->font, &layout, format, brush);
        GdipDeleteBrush(brush);
    }
    GdipDeleteStringFormat(format);
    g_free(text);
    drawn(g);
    return ceilf(box.height);
}

/* Private fonts: fontconfig's application fonts, rebuilt without a file when it is removed. */
typedef struct font_file { char *path; struct font_file *next; } font_file;
static font_file *font_files;

static int application_fonts(void)
{
    FcFontSet *set = FcConfigGetFonts(NULL, FcSetApplication);
    return set ? set->nfont : 0;
}

int AddFontResource(const char *path)
{
    int before = application_fonts();
    if (!FcConfigAppFontAddFile(NULL, (const FcChar8 *)path) || application_fonts() == before)
        return 0;
    font_file *f = calloc(1, sizeof *f);
    f->path = strdup(path);
    f->next = font_files;
    font_files = f;
    return application_fonts() - before;
}

int RemoveFontResource(const char *path)
{
    for (font_file **p = &font_files; *p; p = &(*p)->next)
        if (!strcmp((*p)->path, path)) {
            font_file *f = *p;
            *p = f->next;
            free(f->path);
            free(f);
            FcConfigAppFontClear(NULL);
            for (f = font_files; f; f = f->next)
                FcConfigAppFontAddFile(NULL, (const FcChar8 *)f->path);
            return 1;
        }
    return 0;
}

/* kernel32. Paths: "C:" and "C:\\" stand for "/", a path that begins with "/" is used as it is, and
 * other drive letters don't exist. */
static int path_of(const char *path, char *out, size_t size)
{
    if (path && path[0] == '/')
        snprintf(out, size, "%s", path);
    else if (path && (path[0] == 'C' || path[0] == 'c') && path[1] == ':' && (!path[2] || (path[2] == '\\' && !path[3])))
        snprintf(out, size, "/");
    else
        return 0;
    return 1;
}

int GetDiskFreeSpaceEx(const char *path, int64_t *available, int64_t *total, int64_t *free)
{
    char p[4096];
    struct statvfs s;
    if (!path_of(path, p, sizeof p) || statvfs(p, &s))
        return 0;
    *available = (int64_t)s.f_bavail * s.f_frsize;
    *total = (int64_t)s.f_blocks * s.f_frsize;
    *free = (int64_t)s.f_bfree * s.f_frsize;
    return 1;
}

int GetDriveType(const char *root)
{
    char p[4096];
    struct statfs s;
    if (!path_of(root, p, sizeof p) || statfs(p, &s))
        return 1;
    return s.f_type == 0x01021994 ? 6 : 3;
}

/* The volume's name: the last part of the device mounted there. */
int GetVolumeInformation(const char *path, char *name, int size, uint32_t *serial, uint32_t *length, uint32_t *flags,
                         char *system, int system_size)
{
    char p[4096], device[4096], dir[4096];
    int found = 0;
    FILE *mounts;
    if (!path_of(path, p, sizeof p) || !(mounts = fopen("/proc/mounts", "r")))
        return 0;
    while (fscanf(mounts, "%4095s %4095s %*[^\n]", device, dir) == 2)
        if (!strcmp(dir, p)) {
            snprintf(name, size, "%s", strrchr(device, '/') ? strrchr(device, '/') + 1 : device);
            found = 1;
        }
    fclose(mounts);
    return found;
}

int GetWindowsDirectoryA(char *buffer, int size)
{
    const char *dir = getenv("WINDIR") ? getenv("WINDIR") : "C:\\Windows";
    int n = strlen(dir);
    if (n >= size)
        return n + 1;
    memcpy(buffer, dir, n + 1);
    return n;
}

void RtlZeroMemory(void *destination, int length) { memset(destination, 0, length); }

/* There are no short names: the long one is copied. */
int GetShortPathName(const char *long_path, char *short_path, int size)
{
    int n = strlen(long_path);
    if (n >= size)
        return n + 1;
    memcpy(short_path, long_path, n + 1);
    return n;
}

/* A named mutex, held until the process ends: a lock on a file under /tmp named after it. */
intptr_t CreateMutexA(void *attributes, int owner, const char *name)
{
    char path[4096];
    snprintf(path, sizeof path, "/tmp/%s.mutex", name);
    for (char *c = path + 5; *c; c++)
        if (*c == '/')
            *c = '_';
    int fd = open(path, O_RDWR | O_CREAT, 0666);
    if (fd < 0)
        return 0;
    errno = flock(fd, LOCK_EX | LOCK_NB) ? 183 : 0;
    return fd;
}

void Sleep(int milliseconds)
{
    struct timespec t = { milliseconds / 1000, milliseconds % 1000 * 1000000L };
    nanosleep(&t, NULL);
}

uint32_t GetTickCount(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec * 1000 + t.tv_nsec / 1000000;
}
