/*
 * Stand-in for one Windows system call, kernel32's MoveFileExW, so that frmMain's
 * SerializeXmlData can publish its XML files under Mono on Linux. Mono sends kernel32.dll
 * imports to the running process; this library, loaded with LD_PRELOAD, serves the symbol.
 * It does the real move: the UTF-16 paths are turned into UTF-8 with '\' read as '/', and
 * rename() replaces the target. On failure errno is left as rename() set it, for
 * Marshal.GetLastWin32Error. The program always passes MOVEFILE_REPLACE_EXISTING.
 */
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>

static char *to_utf8(const uint16_t *s)
{
    size_t n = 0;
    while (s[n]) n++;
    char *out = malloc(n * 3 + 1), *p = out;
    if (!out) return NULL;
    for (size_t i = 0; i < n; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c < 0xDC00 && s[i + 1] >= 0xDC00 && s[i + 1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
        if (c == '\\') c = '/';
        if (c < 0x80) *p++ = c;
        else if (c < 0x800) { *p++ = 0xC0 | c >> 6; *p++ = 0x80 | (c & 0x3F); }
        else if (c < 0x10000) { *p++ = 0xE0 | c >> 12; *p++ = 0x80 | (c >> 6 & 0x3F); *p++ = 0x80 | (c & 0x3F); }
        else { *p++ = 0xF0 | c >> 18; *p++ = 0x80 | (c >> 12 & 0x3F); *p++ = 0x80 | (c >> 6 & 0x3F); *p++ = 0x80 | (c & 0x3F); }
    }
    *p = 0;
    return out;
}

int MoveFileExW(const uint16_t *from, const uint16_t *to, unsigned flags)
{
    (void)flags;
    char *a = to_utf8(from), *b = to_utf8(to);
    int ok = a && b && rename(a, b) == 0;
    int err = errno;
    free(a);
    free(b);
    errno = err;
    return ok;
}
