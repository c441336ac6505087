/*
 * Stand-in for Windows DLL entry points that Mono on Linux lacks (see README.md):
 *   kernel32  GetPrivateProfileStringA   (Plug2Sync ModuleGetStrings.vb:5, reads English.ini etc.)
 *   kernel32  RegisterApplicationRestart (Plug2Sync FTMainForm.vb:133, answers S_OK)
 *   shfolder  SHGetFolderPath            (JaldaRel.Utils FTEnviroment.cs:47, CSIDL_MYVIDEO only)
 * Built into libplug2syncwin.so by stubs/native/native.targets and mapped with <dllmap>
 * in the config file of the assembly that declares the function.
 */
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <unistd.h>
#include <pwd.h>

#define S_OK 0
#define E_FAIL ((int32_t)0x80004005)
#define E_INVALIDARG ((int32_t)0x80070057)
#define CSIDL_MYVIDEO 0x000e
#define MAX_PATH 260

/* Windows-1252 bytes 0x80..0x9F (the rest of the byte range is ISO 8859-1). */
static const uint16_t cp1252_80[32] = {
    0x20AC, 0x0081, 0x201A, 0x0192, 0x201E, 0x2026, 0x2020, 0x2021, 0x02C6, 0x2030, 0x0160, 0x2039, 0x0152, 0x008D, 0x017D, 0x008F,
    0x0090, 0x2018, 0x2019, 0x201C, 0x201D, 0x2022, 0x2013, 0x2014, 0x02DC, 0x2122, 0x0161, 0x203A, 0x0153, 0x009D, 0x017E, 0x0178};

static char *trim(char *s, char *end)
{
    while (s < end && isspace((unsigned char)*s)) s++;
    while (end > s && isspace((unsigned char)end[-1])) end--;
    *end = '\0';
    return s;
}

/* Copies the ANSI (Windows-1252) text into buf as UTF-8, which is how Mono reads back an Ansi
 * StringBuilder on Linux; stops before a character that would not fit in size bytes with the
 * terminating zero. Returns the number of characters copied. */
static int copy_ansi(const char *src, char *buf, int size)
{
    int used = 0, chars = 0;
    for (; *src; src++) {
        unsigned c = (unsigned char)*src;
        if (c >= 0x80 && c < 0xA0) c = cp1252_80[c - 0x80];
        int n = c < 0x80 ? 1 : c < 0x800 ? 2 : 3;
        if (used + n > size - 1) break;
        if (n == 1) buf[used] = (char)c;
        else if (n == 2) { buf[used] = (char)(0xC0 | (c >> 6)); buf[used + 1] = (char)(0x80 | (c & 0x3F)); }
        else { buf[used] = (char)(0xE0 | (c >> 12)); buf[used + 1] = (char)(0x80 | ((c >> 6) & 0x3F)); buf[used + 2] = (char)(0x80 | (c & 0x3F)); }
        used += n;
        chars++;
    }
    buf[used] = '\0';
    return chars;
}

/* The default comes from managed code, already UTF-8; copied whole characters only. */
static int copy_utf8(const char *src, char *buf, int size)
{
    int used = 0, chars = 0;
    while (src[used]) {
        int n = 1;
        while ((src[used + n] & 0xC0) == 0x80) n++;
        if (used + n > size - 1) break;
        used += n;
        chars++;
    }
    memcpy(buf, src, used);
    buf[used] = '\0';
    return chars;
}

/* The value of key in [section] of the INI file, or NULL; the caller frees *text. */
static char *ini_lookup(const char *section, const char *key, const char *file, char **text)
{
    FILE *f = fopen(file, "rb");
    *text = NULL;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long len = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *all = malloc(len + 1);
    if (!all || fread(all, 1, len, f) != (size_t)len) { fclose(f); free(all); return NULL; }
    fclose(f);
    all[len] = '\0';
    *text = all;

    int in_section = 0;
    size_t keylen = strlen(key); /* blanks at the end of the key name are ignored, as Windows does */
    while (keylen && isspace((unsigned char)key[keylen - 1])) keylen--;
    for (char *line = all; line && *line;) {
        char *eol = strpbrk(line, "\r\n");
        char *next = eol ? eol + 1 : NULL;
        char *s = trim(line, eol ? eol : line + strlen(line));
        if (*s == '[') {
            char *close = strchr(s, ']');
            char *name = trim(s + 1, close ? close : s + strlen(s));
            in_section = strcasecmp(name, section) == 0;
        } else if (in_section) {
            char *eq = strchr(s, '=');
            char *k = trim(s, eq ? eq : s + strlen(s));
            if (strlen(k) == keylen && strncasecmp(k, key, keylen) == 0) {
                char *v = eq ? eq + 1 : k + strlen(k); /* already trimmed at the line end */
                while (isspace((unsigned char)*v)) v++;
                size_t vl = strlen(v);
                if (vl >= 2 && (v[0] == '"' || v[0] == '\'') && v[vl - 1] == v[0]) { v[vl - 1] = '\0'; v++; }
                return v;
            }
        }
        line = next;
    }
    return NULL;
}

/* Section and key given (the only form the program uses): copies the value, or the default with
 * its trailing blanks cut, truncated to size-1 characters; returns the characters copied. */
int GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *buf, int size, const char *file)
{
    char *text = NULL, *value = NULL;
    int n;
    if (!buf || size <= 0) return 0;
    if (section && key && file) value = ini_lookup(section, key, file, &text);
    if (value) {
        n = copy_ansi(value, buf, size);
    } else {
        n = copy_utf8(def ? def : "", buf, size);
        while (n > 0 && buf[strlen(buf) - 1] == ' ') { buf[strlen(buf) - 1] = '\0'; n--; }
    }
    free(text);
    return n;
}

/* Registering for a restart after a crash has no counterpart here; the call succeeds. */
uint32_t RegisterApplicationRestart(const void *commandline, int flags)
{
    (void)commandline; (void)flags;
    return S_OK;
}

/* XDG_VIDEOS_DIR from $XDG_CONFIG_HOME/user-dirs.dirs (default ~/.config), else $HOME/Videos. */
static void videos_dir(char *out, size_t size)
{
    const char *home = getenv("HOME");
    if (!home || !*home) { struct passwd *pw = getpwuid(getuid()); home = pw ? pw->pw_dir : ""; }
    snprintf(out, size, "%s/Videos", home);

    char conf[4096];
    const char *xdg = getenv("XDG_CONFIG_HOME");
    if (xdg && *xdg == '/') snprintf(conf, sizeof conf, "%s/user-dirs.dirs", xdg);
    else snprintf(conf, sizeof conf, "%s/.config/user-dirs.dirs", home);
    FILE *f = fopen(conf, "r");
    if (!f) return;
    char line[4096];
    while (fgets(line, sizeof line, f)) {
        char *p = line;
        while (isspace((unsigned char)*p)) p++;
        if (strncmp(p, "XDG_VIDEOS_DIR", 14) != 0) continue;
        p += 14;
        while (isspace((unsigned char)*p)) p++;
        if (*p++ != '=') continue;
        while (isspace((unsigned char)*p)) p++;
        if (*p++ != '"') continue;
        char path[4096];
        size_t n = 0;
        if (strncmp(p, "$HOME", 5) == 0) { n = snprintf(path, sizeof path, "%s", home); p += 5; }
        else if (*p != '/') continue;
        for (; *p && *p != '"' && n < sizeof path - 1; p++) {
            if (*p == '\\' && p[1]) p++;
            path[n++] = *p;
        }
        path[n] = '\0';
        snprintf(out, size, "%s", path);
    }
    fclose(f);
}

/* CSIDL_MYVIDEO only. Like the Unicode function on Windows: S_OK with the path in path (UTF-16,
 * at most MAX_PATH characters with the terminating zero), E_FAIL when the folder does not exist,
 * E_INVALIDARG for any other folder. */
int32_t SHGetFolderPath(void *owner, int folder, void *token, uint32_t flags, uint16_t *path)
{
    (void)owner; (void)token; (void)flags;
    if (folder != CSIDL_MYVIDEO) return E_INVALIDARG;
    char dir[4096];
    struct stat st;
    videos_dir(dir, sizeof dir);
    if (stat(dir, &st) != 0 || !S_ISDIR(st.st_mode)) return E_FAIL;

    uint16_t out[MAX_PATH];
    int n = 0;
    for (const unsigned char *p = (const unsigned char *)dir; *p;) {
        uint32_t c = *p++;
        int more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
        if (more) c &= 0x3F >> more;
        while (more-- && (*p & 0xC0) == 0x80) c = (c << 6) | (*p++ & 0x3F);
        if (n + (c >= 0x10000 ? 2 : 1) > MAX_PATH - 1) return E_FAIL;
        if (c >= 0x10000) { c -= 0x10000; out[n++] = (uint16_t)(0xD800 | (c >> 10)); out[n++] = (uint16_t)(0xDC00 | (c & 0x3FF)); }
        else out[n++] = (uint16_t)c;
    }
    out[n] = 0;
    memcpy(path, out, (n + 1) * sizeof(uint16_t));
    return S_OK;
}
