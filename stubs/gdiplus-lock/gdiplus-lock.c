/*
 * Not a stand-in: a lock for Mono's System.Drawing library, libgdiplus, which draws and measures
 * text with Pango through one font map that all threads share. ORION runs each meter's window on
 * its own thread, and text drawn by two windows at once corrupts that font map: Pango warnings,
 * then a crash or a stalled window (seen under Mono; GDI+ on Windows has no such limit).
 * Built into libgdiplus-lock.so, which needs libgdiplus, and mapped in place of it by a Mono
 * config (MONO_CONFIG, see .ci/run): the text and font calls below run one at a time, every other
 * Gdip call reaches libgdiplus unchanged.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <pthread.h>

static pthread_mutex_t lock = PTHREAD_RECURSIVE_MUTEX_INITIALIZER_NP;

#define LOCKED(name, params, args) \
    int name params { \
        static int (*real) params; \
        if (!real) real = (int (*) params) dlsym(RTLD_NEXT, #name); \
        pthread_mutex_lock(&lock); \
        int status = real args; \
        pthread_mutex_unlock(&lock); \
        return status; \
    }

typedef void *P;
LOCKED(GdipDrawString, (P g, P s, int n, P f, P r, P fmt, P b), (g, s, n, f, r, fmt, b))
LOCKED(GdipMeasureString, (P g, P s, int n, P f, P r, P fmt, P box, P fitted, P lines), (g, s, n, f, r, fmt, box, fitted, lines))
LOCKED(GdipMeasureCharacterRanges, (P g, P s, int n, P f, P r, P fmt, int count, P regions), (g, s, n, f, r, fmt, count, regions))
LOCKED(GdipAddPathString, (P path, P s, int n, P family, int style, float size, P r, P fmt), (path, s, n, family, style, size, r, fmt))
LOCKED(GdipAddPathStringI, (P path, P s, int n, P family, int style, float size, P r, P fmt), (path, s, n, family, style, size, r, fmt))
LOCKED(GdipCreateFont, (P family, float size, int style, int unit, P font), (family, size, style, unit, font))
LOCKED(GdipCreateFontFromLogfontA, (P dc, P logfont, P font), (dc, logfont, font))
LOCKED(GdipCreateFontFromLogfontW, (P dc, P logfont, P font), (dc, logfont, font))
LOCKED(GdipCreateFontFromHfontA, (P dc, P hfont, P font), (dc, hfont, font))
LOCKED(GdipCloneFont, (P f, P clone), (f, clone))
LOCKED(GdipDeleteFont, (P f), (f))
LOCKED(GdipGetFontHeight, (P f, P g, P height), (f, g, height))
LOCKED(GdipGetFontHeightGivenDPI, (P f, float dpi, P height), (f, dpi, height))
LOCKED(GdipGetLogFontA, (P f, P g, P logfont), (f, g, logfont))
LOCKED(GdipGetLogFontW, (P f, P g, P logfont), (f, g, logfont))
LOCKED(GdipCreateFontFamilyFromName, (P name, P collection, P family), (name, collection, family))
LOCKED(GdipDeleteFontFamily, (P family), (family))
