/* Stand-in for the Windows kernel32 calls that 008 SolraLix's SMTPServer makes, for Mono on Linux.
 * Built by SolraLix/SolraLix.csproj with gcc into libkernel32stub.so, which SolraLix.dll.config maps
 * "kernel32" and "kernel32.dll" to.
 * GetPrivateProfileString (Unicode form: UTF-16 strings) reads the INI file for real: the value of Key in
 * [Section], names compared without case, the value trimmed; else Default. At most Size - 1 characters are
 * copied, and their count is returned. Backslashes in the file name are taken as folder separators; the
 * file's bytes are read as single-byte (ANSI) characters.
 * AllocConsole answers FALSE: a process here already has its console (the terminal), which is kept. */
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <stdint.h>

typedef uint16_t wchar;

/* UTF-16 to UTF-8 (characters of the basic plane), backslashes to slashes when path is set. */
static void narrow(const wchar *s, char *out, size_t size, int path)
{
    size_t n = 0;
    for (; s && *s && n + 4 < size; s++) {
        unsigned c = *s;
        if (path && c == '\\') c = '/';
        if (c < 0x80) out[n++] = (char)c;
        else if (c < 0x800) { out[n++] = 0xC0 | (c >> 6); out[n++] = 0x80 | (c & 0x3F); }
        else { out[n++] = 0xE0 | (c >> 12); out[n++] = 0x80 | ((c >> 6) & 0x3F); out[n++] = 0x80 | (c & 0x3F); }
    }
    out[n] = 0;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

static int copy_out(const char *value, const wchar *wvalue, wchar *ret, int size)
{
    int n = 0;
    if (size <= 0) return 0;
    if (value) for (; value[n] && n < size - 1; n++) ret[n] = (unsigned char)value[n];
    else for (; wvalue && wvalue[n] && n < size - 1; n++) ret[n] = wvalue[n];
    ret[n] = 0;
    return n;
}

int GetPrivateProfileString(const wchar *section, const wchar *key, const wchar *def, wchar *ret, int size, const wchar *file)
{
    char sec[256], k[256], path[4096], line[4096];
    int insec = 0, n = -1;
    FILE *f;
    narrow(section, sec, sizeof sec, 0);
    narrow(key, k, sizeof k, 0);
    narrow(file, path, sizeof path, 1);
    if ((f = fopen(path, "r")) != NULL) {
        while (n < 0 && fgets(line, sizeof line, f)) {
            char *l = trim(line), *eq;
            if (*l == '[') {
                char *end = strchr(l, ']');
                if (end) *end = 0;
                insec = strcasecmp(trim(l + 1), sec) == 0;
            } else if (insec && *l != ';' && (eq = strchr(l, '=')) != NULL) {
                *eq = 0;
                if (strcasecmp(trim(l), k) == 0) n = copy_out(trim(eq + 1), NULL, ret, size);
            }
        }
        fclose(f);
    }
    return n >= 0 ? n : copy_out(NULL, def, ret, size);
}

int AllocConsole(void)
{
    return 0;
}
