/*
 * Stand-in for the Windows kernel32 profile API call GetPrivateProfileStringA, for Mono on Linux.
 * language.vb declares it from "kernel32"; the build puts this library as libkernel32.so beside
 * DALLETOR.dll, where Mono finds it. As on Windows: section and key match case-insensitively,
 * blanks around names and values are dropped, the value is copied into buf (cut to size-1 bytes)
 * and NUL-terminated, and its length is returned. A missing file, section or key gives def.
 * Backslashes in the file name are read as '/'. The file is in the ANSI code page (Windows-1252),
 * but Mono reads an ANSI string buffer back as UTF-8, so the value is handed over as UTF-8.
 */
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>

/* Windows-1252 0x80..0x9F; 0xA0..0xFF equal U+00A0..U+00FF. */
static const unsigned short cp1252[32] = {
    0x20AC, 0x0081, 0x201A, 0x0192, 0x201E, 0x2026, 0x2020, 0x2021, 0x02C6, 0x2030, 0x0160,
    0x2039, 0x0152, 0x008D, 0x017D, 0x008F, 0x0090, 0x2018, 0x2019, 0x201C, 0x201D, 0x2022,
    0x2013, 0x2014, 0x02DC, 0x2122, 0x0161, 0x203A, 0x0153, 0x009D, 0x017E, 0x0178};

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = '\0';
    return s;
}

/* Copies value into buf (from Windows-1252 to UTF-8 when ansi is set), never more than size-1
   bytes, and returns the bytes written. */
static int copy_out(const char *value, char *buf, int size, int ansi)
{
    int n = 0;
    const unsigned char *p;
    if (buf == NULL || size <= 0) return 0;
    for (p = (const unsigned char *)value; *p; p++) {
        unsigned c = *p < 0x80 || !ansi ? *p : *p < 0xA0 ? cp1252[*p - 0x80] : *p;
        int len = c < 0x80 || !ansi ? 1 : c < 0x800 ? 2 : 3;
        if (n + len > size - 1) break;
        if (len == 1) buf[n++] = (char)c;
        else if (len == 2) {
            buf[n++] = (char)(0xC0 | (c >> 6));
            buf[n++] = (char)(0x80 | (c & 0x3F));
        } else {
            buf[n++] = (char)(0xE0 | (c >> 12));
            buf[n++] = (char)(0x80 | ((c >> 6) & 0x3F));
            buf[n++] = (char)(0x80 | (c & 0x3F));
        }
    }
    buf[n] = '\0';
    return n;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buf, int size, const char *file)
{
    char path[4096], line[8192], *p, *eq;
    int insection = 0, result = -1;
    FILE *f;

    if (def == NULL) def = "";
    if (section == NULL || key == NULL || file == NULL) return copy_out(def, buf, size, 0);
    snprintf(path, sizeof path, "%s", file);
    for (p = path; *p; p++)
        if (*p == '\\') *p = '/';
    f = fopen(path, "rb");
    if (f == NULL) return copy_out(def, buf, size, 0);
    while (result < 0 && fgets(line, sizeof line, f) != NULL) {
        p = trim(line);
        if (*p == '[') {
            char *end = strchr(p, ']');
            if (end != NULL) *end = '\0';
            insection = strcasecmp(trim(p + 1), section) == 0;
        } else if (insection && *p != ';' && (eq = strchr(p, '=')) != NULL) {
            *eq = '\0';
            if (strcasecmp(trim(p), key) == 0) result = copy_out(trim(eq + 1), buf, size, 1);
        }
    }
    fclose(f);
    return result < 0 ? copy_out(def, buf, size, 0) : result;
}
