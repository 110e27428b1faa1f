/* win32stub.c - a plain stand-in for the Windows DLLs (shell32, user32, gdi32, kernel32, winmm, uxtheme) that the program's Declare lines call, for running under Mono; built by the build into libalways2win32.so. */

/*
 * Each export has the calling shape of the Declare that names it (VB Integer = int32_t,
 * Long = int64_t, Short = int16_t, Boolean = 32-bit BOOL, IntPtr = pointer, ByRef = pointer).
 * Strings are UTF-16 (uint16_t). Where the work can be done from the arguments it is done
 * (date and time pictures, text extents from a fixed cell width, memory copies); the tray,
 * sound, keyboard and window placement calls write one line each to stderr and answer success.
 * Mono's window handles are not Win32 windows, so calls aimed at them are answered plainly.
 * Build: gcc -shared -fPIC -O2 -Wall -o libalways2win32.so win32stub.c
 */
#include <stdint.h>
#include <stddef.h>
#include <stdio.h>
#include <string.h>
#include <stdarg.h>
#include <time.h>
#include <unistd.h>

/* ---------- one stderr line per call ---------- */

typedef struct { char b[4096]; size_t n; } Line;

static void lput(Line *l, const char *s, size_t len)
{
    if (len > sizeof l->b - 2 - l->n) len = sizeof l->b - 2 - l->n;
    memcpy(l->b + l->n, s, len);
    l->n += len;
}

static void lprintf(Line *l, const char *fmt, ...) __attribute__((format(printf, 2, 3)));
static void lprintf(Line *l, const char *fmt, ...)
{
    char t[512];
    va_list ap;
    va_start(ap, fmt);
    int k = vsnprintf(t, sizeof t, fmt, ap);
    va_end(ap);
    if (k > 0) lput(l, t, (size_t)k < sizeof t ? (size_t)k : sizeof t - 1);
}

/* Escapes quotes, backslashes and control characters so one call stays on one line. */
static void lbyte(Line *l, unsigned char c)
{
    if (c == '"' || c == '\\') { char t[2] = { '\\', (char)c }; lput(l, t, 2); }
    else if (c < 0x20 || c == 0x7f) lprintf(l, "\\x%02x", c);
    else lput(l, (const char *)&c, 1);
}

/* ANSI (Shift_JIS) text: the bytes as they are, at most max of them. */
static void lbytes(Line *l, const void *p, size_t max)
{
    const char *s = p;
    lput(l, "\"", 1);
    for (size_t i = 0; s && i < max && s[i]; i++) lbyte(l, (unsigned char)s[i]);
    lput(l, "\"", 1);
}

/* UTF-16 text converted to UTF-8, at most max units. */
static void lwide(Line *l, const void *p, size_t max)
{
    const uint16_t *s = p;
    lput(l, "\"", 1);
    for (size_t i = 0; s && i < max && s[i]; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c <= 0xDBFF && i + 1 < max && s[i + 1] >= 0xDC00 && s[i + 1] <= 0xDFFF)
            c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
        else if (c >= 0xD800 && c <= 0xDFFF)
            c = 0xFFFD;
        char t[4];
        if (c < 0x80) { lbyte(l, (unsigned char)c); continue; }
        if (c < 0x800) { t[0] = 0xC0 | (c >> 6); t[1] = 0x80 | (c & 0x3F); lput(l, t, 2); }
        else if (c < 0x10000) { t[0] = 0xE0 | (c >> 12); t[1] = 0x80 | ((c >> 6) & 0x3F); t[2] = 0x80 | (c & 0x3F); lput(l, t, 3); }
        else { t[0] = 0xF0 | (c >> 18); t[1] = 0x80 | ((c >> 12) & 0x3F); t[2] = 0x80 | ((c >> 6) & 0x3F); t[3] = 0x80 | (c & 0x3F); lput(l, t, 4); }
    }
    lput(l, "\"", 1);
}

static void lend(Line *l)
{
    l->b[l->n++] = '\n';
    ssize_t r = write(2, l->b, l->n);
    (void)r;
}

#define LINE(l, name) Line l; l.n = 0; lprintf(&l, "win32stub: %s", name)

/* ---------- shell32 ---------- */

/* The NOTIFYICONDATA structures as CNotifyIcon.vb lays them out (V2 sizes, pointer-aligned). */
typedef struct {
    int32_t cbSize; void *hWnd; int32_t uID, uFlags, uCallbackMessage; void *hIcon;
    uint16_t szTip[128]; int32_t dwState, dwStateMask; uint16_t szInfo[256];
    int32_t uTimeoutOrVersion; uint16_t szInfoTitle[64]; int32_t dwInfoFlags;
} NOTIFYICONDATAW;
typedef struct {
    int32_t cbSize; void *hWnd; int32_t uID, uFlags, uCallbackMessage; void *hIcon;
    char szTip[128]; int32_t dwState, dwStateMask; char szInfo[256];
    int32_t uTimeoutOrVersion; char szInfoTitle[64]; int32_t dwInfoFlags;
} NOTIFYICONDATAA;
#if UINTPTR_MAX == 0xFFFFFFFFFFFFFFFFu
_Static_assert(offsetof(NOTIFYICONDATAW, szTip) == 40 && offsetof(NOTIFYICONDATAW, szInfo) == 304 &&
               offsetof(NOTIFYICONDATAW, szInfoTitle) == 820 && sizeof(NOTIFYICONDATAW) == 952, "NIDW");
_Static_assert(offsetof(NOTIFYICONDATAA, szTip) == 40 && offsetof(NOTIFYICONDATAA, szInfo) == 176 &&
               offsetof(NOTIFYICONDATAA, szInfoTitle) == 436 && sizeof(NOTIFYICONDATAA) == 504, "NIDA");
#endif

#define NIF_MESSAGE 0x1
#define NIF_TIP 0x4
#define NIF_INFO 0x10
#define NIM_SETVERSION 4

static const char *nim_name(int32_t m)
{
    static const char *n[] = { "NIM_ADD", "NIM_MODIFY", "NIM_DELETE", "NIM_SETFOCUS", "NIM_SETVERSION" };
    return (m >= 0 && m <= 4) ? n[m] : "NIM_?";
}

/* One line per call: the message, and the tooltip and balloon when their flags say so. */
static int32_t notify_line(const char *name, int32_t msg, int wide, int32_t uID, int32_t uFlags, int32_t cbMsg,
                           const void *tip, const void *info, const void *title, size_t tipn, size_t infon,
                           size_t titlen, int32_t infoFlags, int32_t version)
{
    void (*text)(Line *, const void *, size_t) = wide ? lwide : lbytes;
    LINE(l, name);
    lprintf(&l, " %s(%d) uID=%d uFlags=0x%x", nim_name(msg), msg, uID, uFlags);
    if (uFlags & NIF_MESSAGE) lprintf(&l, " uCallbackMessage=0x%x", cbMsg);
    if (uFlags & NIF_TIP) { lput(&l, " tip=", 5); text(&l, tip, tipn); }
    if (uFlags & NIF_INFO) {
        lput(&l, " balloon title=", 15); text(&l, title, titlen);
        lput(&l, " text=", 6); text(&l, info, infon);
        lprintf(&l, " infoflags=0x%x", infoFlags);
    }
    if (msg == NIM_SETVERSION) lprintf(&l, " version=%d", version);
    lend(&l);
    return 1;
}

#define NOTIFY(name, wide)                                                                       \
    if (!d) return 0;                                                                            \
    return notify_line(name, dwMessage, wide, d->uID, d->uFlags, d->uCallbackMessage, d->szTip,  \
                       d->szInfo, d->szInfoTitle, sizeof d->szTip / sizeof d->szTip[0],          \
                       sizeof d->szInfo / sizeof d->szInfo[0],                                   \
                       sizeof d->szInfoTitle / sizeof d->szInfoTitle[0], d->dwInfoFlags, d->uTimeoutOrVersion);

int32_t Shell_NotifyIconW(int32_t dwMessage, NOTIFYICONDATAW *d) { NOTIFY("Shell_NotifyIconW", 1) }
int32_t Shell_NotifyIconA(int32_t dwMessage, NOTIFYICONDATAA *d) { NOTIFY("Shell_NotifyIconA", 0) }

/* No icon: the SHFILEINFOW structure (cbFileInfo bytes) comes back zeroed. */
int32_t SHGetFileInfoW(const uint16_t *pszPath, int32_t dwFileAttributes, void *psfi, int32_t cbFileInfo, int32_t uFlags)
{
    (void)pszPath; (void)dwFileAttributes; (void)uFlags;
    if (psfi && cbFileInfo > 0) memset(psfi, 0, (size_t)cbFileInfo);
    return 0;
}

/* ---------- winmm ---------- */

int32_t waveOutGetNumDevs(void) { return 1; }

int32_t PlaySoundW(const uint16_t *name, int32_t hModule, int32_t dwFlags)
{
    LINE(l, "PlaySoundW");
    if (name) { lput(&l, " name=", 6); lwide(&l, name, 4096); } else lput(&l, " name=(null, stop)", 18);
    lprintf(&l, " hModule=%d flags=0x%x", hModule, dwFlags);
    lend(&l);
    return 1;
}

/* ---------- user32: windows, messages, menus ---------- */

int64_t ShowWindow(int64_t hwnd, int64_t nCmdShow)
{
    LINE(l, "ShowWindow");
    lprintf(&l, " hwnd=0x%llx nCmdShow=%lld", (unsigned long long)hwnd, (long long)nCmdShow);
    lend(&l);
    return 1;
}

int32_t SetWindowPos(int32_t hwnd, int32_t after, int32_t x, int32_t y, int32_t cx, int32_t cy, int32_t flags)
{
    LINE(l, "SetWindowPos");
    lprintf(&l, " hwnd=0x%x after=%d", (uint32_t)hwnd, after);
    if (after >= -2 && after <= 1) lprintf(&l, "(%s)", (const char *[]){ "HWND_NOTOPMOST", "HWND_TOPMOST", "HWND_TOP", "HWND_BOTTOM" }[after + 2]);
    lprintf(&l, " x=%d y=%d cx=%d cy=%d flags=0x%x", x, y, cx, cy, flags);
    lend(&l);
    return 1;
}

#define EM_GETLINECOUNT 0xBA
int32_t SendMessageW(void *hWnd, int32_t msg, int32_t wParam, void *lParam)
{
    (void)hWnd; (void)wParam; (void)lParam;
    return msg == EM_GETLINECOUNT ? 1 : 0;
}

int32_t PostMessageW(void *hWnd, int32_t msg, int32_t wParam, void *lParam)
{
    LINE(l, "PostMessageW");
    lprintf(&l, " hwnd=%p msg=0x%x wParam=%d lParam=%p", hWnd, msg, wParam, lParam);
    lend(&l);
    return 1;
}

int32_t PostMessageA(void *hWnd, int32_t msg, int32_t wParam, int32_t lParam)
{
    LINE(l, "PostMessageA");
    lprintf(&l, " hwnd=%p msg=0x%x wParam=%d lParam=%d", hWnd, msg, wParam, lParam);
    lend(&l);
    return 1;
}

int32_t TrackPopupMenu(void *hMenu, int32_t flags, int32_t x, int32_t y, int32_t reserved, void *hWnd, int32_t prc)
{
    (void)hMenu; (void)flags; (void)x; (void)y; (void)reserved; (void)hWnd; (void)prc;
    return 0; /* menu dismissed */
}

typedef struct { int32_t x, y; } POINT;
int32_t GetCursorPos(POINT *p)
{
    if (p) p->x = p->y = 0;
    return 1;
}

/* ---------- user32: painting, scrolling, metrics ---------- */

typedef struct { int32_t left, top, right, bottom; } RECT;
#define FAKE_DC 1

/* PAINTSTRUCT is declared with VB Long fields; only its first field (hdc) is written. */
int64_t BeginPaint(void *hWnd, int64_t *ps) { (void)hWnd; if (ps) *ps = FAKE_DC; return FAKE_DC; }
int64_t EndPaint(void *hWnd, int64_t *ps) { (void)hWnd; (void)ps; return 1; }

/* Zero scroll: nMin, nMax, nPage, nPos and nTrackPos (bytes 8..27 of the Windows layout). */
int64_t GetScrollInfo(void *hWnd, int64_t nBar, unsigned char *si)
{
    (void)hWnd; (void)nBar;
    if (si) memset(si + 8, 0, 20);
    return 1;
}
int32_t GetScrollPos(void *hWnd, int32_t nBar) { (void)hWnd; (void)nBar; return 0; }
int32_t SetScrollPos(void *hWnd, int32_t nBar, int32_t nPos, int32_t bRedraw) { (void)hWnd; (void)nBar; (void)nPos; (void)bRedraw; return 0; }

int32_t GetSystemMetrics(int32_t i)
{
    switch (i) {
    case 0: return 800;                          /* SM_CXSCREEN */
    case 1: return 600;                          /* SM_CYSCREEN */
    case 2: case 3: case 20: case 21: return 17; /* scroll bar sizes */
    case 4: return 19;                           /* SM_CYCAPTION */
    case 11: case 12: return 32;                 /* SM_CXICON, SM_CYICON */
    case 49: case 50: return 16;                 /* SM_CXSMICON, SM_CYSMICON */
    default: return 0;
    }
}

int32_t FillRect(int32_t hDC, RECT *r, int64_t hBrush) { (void)hDC; (void)r; (void)hBrush; return 1; }
int32_t GetClientRect(int32_t hWnd, RECT *r) { (void)hWnd; if (r) memset(r, 0, sizeof *r); return 1; }
int32_t HideCaret(void *hWnd) { (void)hWnd; return 1; }
int32_t GetDC(void *hWnd) { (void)hWnd; return FAKE_DC; }
int32_t ReleaseDC(void *hWnd, int32_t hDC) { (void)hWnd; (void)hDC; return 1; }

/*
 * Text extents from a fixed cell: 8 px for chars below 0x80, 16 px for others, 16 px lines.
 * CR/LF start a new line unless DT_SINGLELINE; with DT_END_ELLIPSIS the text is one line, cut to
 * the rect's width with "..." (written in place, NUL-terminated, under DT_MODIFYSTRING: the
 * caller's buffer holds 4 chars more than the text). Returns the height.
 */
#define CELL_NARROW 8
#define CELL_WIDE 16
#define LINE_HEIGHT 16
#define DT_SINGLELINE 0x20
#define DT_CALCRECT 0x400
#define DT_END_ELLIPSIS 0x8000
#define DT_MODIFYSTRING 0x10000

static int cell(uint16_t c)
{
    if (c >= 0xDC00 && c <= 0xDFFF) return 0; /* second half of a pair: counted with the first */
    return c < 0x80 ? CELL_NARROW : CELL_WIDE;
}

int32_t DrawTextW(int32_t hDC, uint16_t *s, int32_t count, RECT *r, int32_t fmt)
{
    (void)hDC;
    if (!s || !r) return 0;
    int n = 0;
    if (count < 0) while (s[n]) n++;
    else n = count;

    int limit = r->right - r->left, lines = 1, w = 0, maxw = 0;
    if (fmt & DT_END_ELLIPSIS) {
        for (int i = 0; i < n; i++) w += cell(s[i]);
        if (w > limit) {
            int ell = 3 * CELL_NARROW, keep = 0;
            w = 0;
            while (keep < n && w + cell(s[keep]) + ell <= limit) w += cell(s[keep++]); /* a pair stays whole */
            if (fmt & DT_MODIFYSTRING) { s[keep] = s[keep + 1] = s[keep + 2] = '.'; s[keep + 3] = 0; }
            w += ell;
        }
        maxw = w;
    } else {
        for (int i = 0; i < n; i++) {
            if (!(fmt & DT_SINGLELINE) && (s[i] == '\r' || s[i] == '\n')) {
                if (s[i] == '\r' && i + 1 < n && s[i + 1] == '\n') i++;
                if (w > maxw) maxw = w;
                w = 0;
                lines++;
                continue;
            }
            w += cell(s[i]);
        }
        if (w > maxw) maxw = w;
    }
    if (fmt & DT_CALCRECT) {
        r->right = r->left + maxw;
        r->bottom = r->top + lines * LINE_HEIGHT;
    }
    return lines * LINE_HEIGHT;
}

/* ---------- user32: keyboard ---------- */

#define VK_CAPITAL 0x14
#define VK_NUMLOCK 0x90
#define VK_SCROLL 0x91
#define KEYEVENTF_KEYUP 0x2

static int toggled[256], down[256];

int16_t GetKeyState(int32_t nVirtKey)
{
    if (nVirtKey < 0 || nVirtKey > 255) return 0;
    return (int16_t)((down[nVirtKey] ? 0x8000 : 0) | (toggled[nVirtKey] ? 1 : 0));
}

void keybd_event(uint8_t bVk, uint8_t bScan, int32_t dwFlags, void *dwExtraInfo)
{
    const char *name = bVk == VK_NUMLOCK ? "NumLock" : bVk == VK_CAPITAL ? "CapsLock" : bVk == VK_SCROLL ? "ScrollLock" : "key";
    int up = (dwFlags & KEYEVENTF_KEYUP) != 0;
    if (!up) toggled[bVk] ^= 1;
    down[bVk] = !up;
    LINE(l, "keybd_event");
    lprintf(&l, " vk=0x%02x(%s) scan=0x%02x flags=0x%x extra=%p %s", bVk, name, bScan, dwFlags, dwExtraInfo, up ? "up" : "down");
    if (bVk == VK_NUMLOCK || bVk == VK_CAPITAL || bVk == VK_SCROLL) lprintf(&l, " -> %s %s", name, toggled[bVk] ? "on" : "off");
    lend(&l);
}

/* ---------- gdi32, uxtheme ---------- */

int32_t GetStockObject(int32_t i) { return 0x100 + i; }
int32_t IsThemeActive(void) { return 0; }

/* ---------- kernel32 ---------- */

void RtlMoveMemory(void *dst, const void *src, int32_t len)
{
    if (dst && src && len > 0) memmove(dst, src, (size_t)len);
}

typedef struct { uint16_t wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds; } SYSTEMTIME;

#define DATE_LONGDATE 0x2
#define DATE_YEARMONTH 0x8
#define TIME_NOMINUTESORSECONDS 0x1
#define TIME_NOSECONDS 0x2
#define TIME_NOTIMEMARKER 0x4
#define TIME_FORCE24HOURFORMAT 0x8

/* Pictures of a Japanese user (ja-JP). */
static const uint16_t PIC_SHORTDATE[] = u"yyyy/MM/dd";
static const uint16_t PIC_LONGDATE[] = u"yyyy'年'M'月'd'日'";
static const uint16_t PIC_YEARMONTH[] = u"yyyy'年'M'月'";
static const uint16_t PIC_TIME[] = u"H:mm:ss";
static const uint16_t *DAY_SHORT[] = { u"日", u"月", u"火", u"水", u"木", u"金", u"土" };
static const uint16_t *DAY_LONG[] = { u"日曜日", u"月曜日", u"火曜日", u"水曜日", u"木曜日", u"金曜日", u"土曜日" };

typedef struct { uint16_t b[256]; int n; } WBuf;

static void wput(WBuf *o, const uint16_t *s)
{
    while (*s && o->n < 255) o->b[o->n++] = *s++;
}
static void wnum(WBuf *o, int v, int width)
{
    char t[16];
    snprintf(t, sizeof t, "%0*d", width, v);
    for (char *p = t; *p && o->n < 255; p++) o->b[o->n++] = (uint16_t)*p;
}

static int leap(int y) { return (y % 4 == 0 && y % 100 != 0) || y % 400 == 0; }
static int mdays(int y, int m) { static const int d[] = { 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31 }; return m == 2 && leap(y) ? 29 : d[m - 1]; }
static int weekday(int y, int m, int d)
{
    static const int t[] = { 0, 3, 2, 5, 0, 3, 5, 1, 4, 6, 2, 4 };
    if (m < 3) y--;
    return (y + y / 4 - y / 100 + y / 400 + t[m - 1] + d) % 7;
}

/*
 * Expands a picture. Date pictures know d M y g, time pictures h H m s t; other characters and
 * 'quoted' text are copied ('' is an apostrophe). A time field left out by the flags takes the
 * separators before it along (or, at the start, those after it), as "H:mm:ss" -> "H:mm".
 */
static void expand(WBuf *o, const uint16_t *pic, const SYSTEMTIME *st, int is_time, int flags)
{
    int field_end = 0, any_field = 0, drop_lits = 0;
    for (const uint16_t *p = pic; *p;) {
        uint16_t c = *p;
        if (c == '\'') {
            p++;
            if (*p == '\'') { if (!drop_lits && o->n < 255) o->b[o->n++] = '\''; p++; continue; }
            while (*p && !(*p == '\'' && p[1] != '\'')) {
                if (*p == '\'') p++;
                if (!drop_lits && o->n < 255) o->b[o->n++] = *p;
                p++;
            }
            if (*p) p++;
            continue;
        }
        int is_field = is_time ? (c == 'h' || c == 'H' || c == 'm' || c == 's' || c == 't')
                               : (c == 'd' || c == 'M' || c == 'y' || c == 'g');
        if (!is_field) {
            if (!drop_lits && o->n < 255) o->b[o->n++] = c;
            p++;
            continue;
        }
        int k = 0;
        while (p[k] == c) k++;
        p += k;
        int skip = is_time && (((c == 'm' || c == 's') && (flags & TIME_NOMINUTESORSECONDS)) ||
                               (c == 's' && (flags & TIME_NOSECONDS)) ||
                               (c == 't' && (flags & TIME_NOTIMEMARKER)));
        if (skip) {
            o->n = field_end;          /* the separators before it go */
            drop_lits = !any_field;    /* at the start, those after it go */
            continue;
        }
        drop_lits = 0;
        int w = k >= 2 ? 2 : 1;
        switch (c) {
        case 'd':
            if (k <= 2) wnum(o, st->wDay, w);
            else wput(o, (k == 3 ? DAY_SHORT : DAY_LONG)[weekday(st->wYear, st->wMonth, st->wDay)]);
            break;
        case 'M':
            if (k <= 2) wnum(o, st->wMonth, w);
            else { wnum(o, st->wMonth, 1); if (k >= 4) wput(o, u"月"); }
            break;
        case 'y':
            if (k <= 2) wnum(o, st->wYear % 100, w); else wnum(o, st->wYear, 1);
            break;
        case 'g': wput(o, u"西暦"); break;
        case 'h':
            if (!(flags & TIME_FORCE24HOURFORMAT)) { wnum(o, st->wHour % 12 ? st->wHour % 12 : 12, w); break; }
            /* fall through */
        case 'H': wnum(o, st->wHour, w); break;
        case 'm': wnum(o, st->wMinute, w); break;
        case 's': wnum(o, st->wSecond, w); break;
        case 't':
            if (k >= 2) wput(o, st->wHour < 12 ? u"午前" : u"午後");
            else wput(o, u"午");
            break;
        }
        field_end = o->n;
        any_field = 1;
    }
}

/* The buffer protocol: cch 0 asks for the size in characters including the NUL. */
static int32_t deliver(const WBuf *o, uint16_t *out, int32_t cch)
{
    int32_t need = o->n + 1;
    if (cch == 0) return need;
    if (!out || cch < need) return 0; /* ERROR_INSUFFICIENT_BUFFER */
    memcpy(out, o->b, (size_t)o->n * sizeof o->b[0]);
    out[o->n] = 0;
    return need;
}

static void now_if_null(const SYSTEMTIME **st, SYSTEMTIME *tmp)
{
    if (*st) return;
    time_t t = time(NULL);
    struct tm tm;
    localtime_r(&t, &tm);
    memset(tmp, 0, sizeof *tmp);
    tmp->wYear = tm.tm_year + 1900; tmp->wMonth = tm.tm_mon + 1; tmp->wDay = tm.tm_mday;
    tmp->wDayOfWeek = tm.tm_wday; tmp->wHour = tm.tm_hour; tmp->wMinute = tm.tm_min; tmp->wSecond = tm.tm_sec;
    *st = tmp;
}

int32_t GetDateFormatW(int32_t Locale, int32_t dwFlags, const SYSTEMTIME *st, const uint16_t *lpFormat, uint16_t *lpDateStr, int32_t cchDate)
{
    (void)Locale;
    SYSTEMTIME tmp;
    now_if_null(&st, &tmp);
    if (cchDate < 0 || st->wMonth < 1 || st->wMonth > 12 || st->wDay < 1 || st->wDay > mdays(st->wYear, st->wMonth))
        return 0; /* ERROR_INVALID_PARAMETER */
    const uint16_t *pic = lpFormat ? lpFormat
                        : (dwFlags & DATE_YEARMONTH) ? PIC_YEARMONTH
                        : (dwFlags & DATE_LONGDATE) ? PIC_LONGDATE : PIC_SHORTDATE;
    WBuf o = { .n = 0 };
    expand(&o, pic, st, 0, 0);
    return deliver(&o, lpDateStr, cchDate);
}

int32_t GetTimeFormatW(int32_t Locale, int32_t dwFlags, const SYSTEMTIME *st, const uint16_t *lpFormat, uint16_t *lpTimeStr, int32_t cchTime)
{
    (void)Locale;
    SYSTEMTIME tmp;
    now_if_null(&st, &tmp);
    if (cchTime < 0 || st->wHour > 23 || st->wMinute > 59 || st->wSecond > 59)
        return 0; /* ERROR_INVALID_PARAMETER */
    WBuf o = { .n = 0 };
    expand(&o, lpFormat ? lpFormat : PIC_TIME, st, 1, dwFlags);
    return deliver(&o, lpTimeStr, cchTime);
}
