/* Stand-in for kernel32.dll on Mono (Linux): the entries that RalleRex declares.
 * MultiByteToWideChar converts code page 437 (with MB_USEGLYPHCHARS, the glyphs that the DOS
 * screen shows for the control bytes) and UTF-8, which is what Mono hands over for an LPStr;
 * CreateFileA opens a file or device through Mono's own file layer (System.IO.MonoIO.Open), so the
 * handle it returns serves a FileStream, with the DOS device names LPTn and COMn taken as
 * /dev/lp(n-1) and /dev/ttyS(n-1). Built by RalleRex.vbproj into libkernel32.so beside the exe;
 * App.config maps the DLL name to it. */
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>

typedef struct _Mono Mono;
extern Mono *mono_get_root_domain(void);
extern Mono *mono_domain_get(void);
extern Mono *mono_thread_attach(Mono *domain);
extern Mono *mono_get_corlib(void);
extern Mono *mono_class_from_name(Mono *image, const char *space, const char *name);
extern Mono *mono_method_desc_new(const char *desc, int include_namespace);
extern Mono *mono_method_desc_search_in_class(Mono *desc, Mono *klass);
extern void mono_method_desc_free(Mono *desc);
extern Mono *mono_runtime_invoke(Mono *method, void *obj, void **params, Mono **exc);
extern void *mono_object_unbox(Mono *obj);
extern Mono *mono_string_new(Mono *domain, const char *text);

#define MB_USEGLYPHCHARS 4
#define GENERIC_READ 0x80000000u
#define GENERIC_WRITE 0x40000000u

static const uint16_t cp437_high[128] = {
    0x00C7, 0x00FC, 0x00E9, 0x00E2, 0x00E4, 0x00E0, 0x00E5, 0x00E7,
    0x00EA, 0x00EB, 0x00E8, 0x00EF, 0x00EE, 0x00EC, 0x00C4, 0x00C5,
    0x00C9, 0x00E6, 0x00C6, 0x00F4, 0x00F6, 0x00F2, 0x00FB, 0x00F9,
    0x00FF, 0x00D6, 0x00DC, 0x00A2, 0x00A3, 0x00A5, 0x20A7, 0x0192,
    0x00E1, 0x00ED, 0x00F3, 0x00FA, 0x00F1, 0x00D1, 0x00AA, 0x00BA,
    0x00BF, 0x2310, 0x00AC, 0x00BD, 0x00BC, 0x00A1, 0x00AB, 0x00BB,
    0x2591, 0x2592, 0x2593, 0x2502, 0x2524, 0x2561, 0x2562, 0x2556,
    0x2555, 0x2563, 0x2551, 0x2557, 0x255D, 0x255C, 0x255B, 0x2510,
    0x2514, 0x2534, 0x252C, 0x251C, 0x2500, 0x253C, 0x255E, 0x255F,
    0x255A, 0x2554, 0x2569, 0x2566, 0x2560, 0x2550, 0x256C, 0x2567,
    0x2568, 0x2564, 0x2565, 0x2559, 0x2558, 0x2552, 0x2553, 0x256B,
    0x256A, 0x2518, 0x250C, 0x2588, 0x2584, 0x258C, 0x2590, 0x2580,
    0x03B1, 0x00DF, 0x0393, 0x03C0, 0x03A3, 0x03C3, 0x00B5, 0x03C4,
    0x03A6, 0x0398, 0x03A9, 0x03B4, 0x221E, 0x03C6, 0x03B5, 0x2229,
    0x2261, 0x00B1, 0x2265, 0x2264, 0x2320, 0x2321, 0x00F7, 0x2248,
    0x00B0, 0x2219, 0x00B7, 0x221A, 0x207F, 0x00B2, 0x25A0, 0x00A0,
};

static const uint16_t cp437_glyph[32] = {
    0x0000, 0x263A, 0x263B, 0x2665, 0x2666, 0x2663, 0x2660, 0x2022,
    0x25D8, 0x25CB, 0x25D9, 0x2642, 0x2640, 0x266A, 0x266B, 0x263C,
    0x25BA, 0x25C4, 0x2195, 0x203C, 0x00B6, 0x00A7, 0x25AC, 0x21A8,
    0x2191, 0x2193, 0x2192, 0x2190, 0x221F, 0x2194, 0x25B2, 0x25BC,
};

/* Decodes one character at s (n bytes left); returns the bytes used, 0 when invalid. */
static int decode(uint32_t cp, uint32_t flags, const unsigned char *s, int n, uint32_t *c)
{
    if (cp == 437) {
        if (s[0] >= 0x80)
            *c = cp437_high[s[0] - 0x80];
        else if ((flags & MB_USEGLYPHCHARS) && s[0] && s[0] < 0x20)
            *c = cp437_glyph[s[0]];
        else if ((flags & MB_USEGLYPHCHARS) && s[0] == 0x7F)
            *c = 0x2302;
        else
            *c = s[0];
        return 1;
    }
    /* UTF-8 (65001, and the ANSI code page, which is UTF-8 under Mono). */
    if (s[0] < 0x80) { *c = s[0]; return 1; }
    int len = s[0] >= 0xF0 ? 4 : s[0] >= 0xE0 ? 3 : s[0] >= 0xC0 ? 2 : 0;
    if (!len || len > n)
        return 0;
    *c = s[0] & (0x7F >> len);
    for (int i = 1; i < len; i++) {
        if ((s[i] & 0xC0) != 0x80)
            return 0;
        *c = (*c << 6) | (s[i] & 0x3F);
    }
    return len;
}

int32_t MultiByteToWideChar(uint32_t cp, uint32_t flags, const char *mb, int32_t cb, uint16_t *wide, int32_t cch)
{
    const unsigned char *s = (const unsigned char *)mb;
    int32_t out = 0;
    if (!mb || (cp != 437 && cp != 65001 && cp != 0))
        return 0;
    if (cb < 0)
        cb = (int32_t)strlen(mb) + 1;   /* the terminator is converted and counted too */
    for (int i = 0; i < cb;) {
        uint32_t c;
        int used = decode(cp, flags, s + i, cb - i, &c);
        if (!used) { c = 0xFFFD; used = 1; }
        i += used;
        int units = c > 0xFFFF ? 2 : 1;
        if (cch) {
            if (out + units > cch)
                return 0;   /* ERROR_INSUFFICIENT_BUFFER */
            if (units == 2) {
                wide[out] = (uint16_t)(0xD800 + ((c - 0x10000) >> 10));
                wide[out + 1] = (uint16_t)(0xDC00 + ((c - 0x10000) & 0x3FF));
            } else
                wide[out] = (uint16_t)c;
        }
        out += units;
    }
    return out;
}

intptr_t CreateFileA(const char *name, uint32_t access, uint32_t share, intptr_t security, uint32_t disposition, uint32_t flags, intptr_t templ)
{
    char path[4096];
    int n;
    Mono *klass, *desc, *method, *exc = 0, *result;
    void *args[6];
    int32_t mode = (int32_t)disposition;   /* CREATE_NEW..TRUNCATE_EXISTING = FileMode 1..5 */
    int32_t fileaccess = ((access & GENERIC_READ) ? 1 : 0) | ((access & GENERIC_WRITE) ? 2 : 0);
    int32_t fileshare = (int32_t)(share & 7), options = 0, error = 0;

    if (!name || mode < 1 || mode > 5)
        return -1;
    if (!fileaccess)
        fileaccess = 1;
    if (!strncasecmp(name, "LPT", 3) && sscanf(name + 3, "%d", &n) == 1 && n > 0)
        snprintf(path, sizeof path, "/dev/lp%d", n - 1);
    else if (!strncasecmp(name, "COM", 3) && sscanf(name + 3, "%d", &n) == 1 && n > 0)
        snprintf(path, sizeof path, "/dev/ttyS%d", n - 1);
    else
        snprintf(path, sizeof path, "%s", name);

    if (!mono_domain_get())
        mono_thread_attach(mono_get_root_domain());
    klass = mono_class_from_name(mono_get_corlib(), "System.IO", "MonoIO");
    desc = mono_method_desc_new(":Open(string,System.IO.FileMode,System.IO.FileAccess,System.IO.FileShare,System.IO.FileOptions,System.IO.MonoIOError&)", 1);
    method = klass && desc ? mono_method_desc_search_in_class(desc, klass) : 0;
    if (desc)
        mono_method_desc_free(desc);
    if (!method)
        return -1;
    args[0] = mono_string_new(mono_domain_get(), path);
    args[1] = &mode;
    args[2] = &fileaccess;
    args[3] = &fileshare;
    args[4] = &options;
    args[5] = &error;
    result = mono_runtime_invoke(method, 0, args, &exc);
    if (exc || !result)
        return -1;
    return *(intptr_t *)mono_object_unbox(result);   /* -1 (INVALID_HANDLE_VALUE) on failure */
}
