/*
 * Stand-in for the few Windows DLL calls that SharedCode declares (KERNEL32.DLL, kernel32.dll,
 * shell32, shell32.dll, user32.dll). Windows DLLs are not to be had under Mono, so
 * SharedCode.dll.config maps those names to this library. It holds only the six functions
 * SharedCode calls:
 *   GetPrivateProfileStringA / WritePrivateProfileStringA  - INI files (IniFile.vb)
 *   SetProcessWorkingSetSize                               - Misc.SaveMemory
 *   SHGetFileInfo / ExtractIconEx                          - ExtractIcon.vb; a blank placeholder
 *     icon of the asked size (16x16 small, 32x32 large) stands in for the shell's art.
 *   DestroyIcon                                            - ExtractIcon.vb, frees such an icon
 * Built by SharedCode.vbproj with gcc.
 */
#include <ctype.h>
#include <dlfcn.h>
#include <malloc.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Callers pass Windows paths such as BaseDirectory + "config\name.ini". */
static char *unix_path(const char *path)
{
    char *p = strdup(path ? path : "");
    for (char *c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

static char *read_all(const char *path)
{
    char *name = unix_path(path);
    FILE *f = fopen(name, "rb");
    free(name);
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *text = malloc(n + 1);
    n = (long)fread(text, 1, n, f);
    text[n] = 0;
    fclose(f);
    return text;
}

/* Trims blanks and the line end in place; returns the start. */
static char *trim(char *s, char *end)
{
    while (s < end && isspace((unsigned char)*s))
        s++;
    while (end > s && isspace((unsigned char)end[-1]))
        end--;
    *end = 0;
    return s;
}

/* Is the text before '=' the key, blanks aside? */
static int is_key(const char *line, const char *eq, const char *key)
{
    while (eq > line && isspace((unsigned char)eq[-1]))
        eq--;
    return (size_t)(eq - line) == strlen(key) && strncasecmp(line, key, eq - line) == 0;
}

/* Section header "[name]" on this line? */
static int is_section(const char *line, const char *section)
{
    size_t n = strlen(section);
    return line[0] == '[' && strncasecmp(line + 1, section, n) == 0 && line[n + 1] == ']';
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *file)
{
    const char *found = def ? def : "";
    char *text = read_all(file);
    char *value = NULL;
    if (text && section && key) {
        int inside = 0;
        for (char *line = text; line && *line && !value;) {
            char *next = strchr(line, '\n');
            char *end = next ? next : line + strlen(line);
            char *l = trim(line, end);
            if (*l == '[')
                inside = is_section(l, section);
            else if (inside && *l != ';') {
                char *eq = strchr(l, '=');
                if (eq && is_key(l, eq, key))
                    value = trim(eq + 1, eq + 1 + strlen(eq + 1));
            }
            line = next ? next + 1 : NULL;
        }
    }
    if (value)
        found = value;
    int count = 0;
    if (size > 0) {
        count = (int)strlen(found);
        if (count > size - 1)
            count = size - 1;
        memcpy(buffer, found, count);
        buffer[count] = 0;
    }
    free(text);
    return count;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    if (!section || !key)
        return 0;
    char *text = read_all(file);
    size_t cap = (text ? strlen(text) : 0) + strlen(section) + strlen(key) + (value ? strlen(value) : 0) + 16;
    char *out = malloc(cap);
    size_t len = 0;
    int inside = 0, seen = 0, done = 0;
#define PUT(...) len += sprintf(out + len, __VA_ARGS__)
    for (char *line = text; line && *line;) {
        char *next = strchr(line, '\n');
        char *end = next ? next : line + strlen(line);
        char *l = trim(line, end);
        if (*l == '[') {
            if (inside && !done && value) {
                PUT("%s=%s\n", key, value);
                done = 1;
            }
            inside = is_section(l, section);
            seen |= inside;
        } else if (inside && !done) {
            char *eq = strchr(l, '=');
            if (eq && is_key(l, eq, key)) {
                if (value)
                    PUT("%s=%s\n", key, value);
                done = 1;
                line = next ? next + 1 : NULL;
                continue;
            }
        }
        if (*l)
            PUT("%s\n", l);
        line = next ? next + 1 : NULL;
    }
    if (value && !done) {
        if (!seen)
            PUT("[%s]\n", section);
        PUT("%s=%s\n", key, value);
    }
#undef PUT
    char *name = unix_path(file);
    FILE *f = fopen(name, "wb");
    free(name);
    int ok = f && fwrite(out, 1, len, f) == len;
    if (f)
        ok = (fclose(f) == 0) && ok;
    free(out);
    free(text);
    return ok;
}

int SetProcessWorkingSetSize(void *process, intptr_t minimum, intptr_t maximum)
{
    (void)process; (void)minimum; (void)maximum;
    malloc_trim(0);
    return 1;
}

static int (*dispose)(void *);

/* A blank icon as libgdiplus makes it, the handle form Mono's Icon.FromHandle takes. */
static void *blank_icon(int side)
{
    static int (*startup)(uintptr_t *, const void *, void *);
    static int (*from_scan0)(int, int, int, int, unsigned char *, void **);
    static int (*to_hicon)(void *, void **);
    if (!startup) {
        void *gdi = dlopen("libgdiplus.so.0", RTLD_NOW);
        if (!gdi)
            return NULL;
        struct { unsigned version; void *callback; int nobg, noext; } input = {1, NULL, 0, 0};
        uintptr_t token;
        from_scan0 = dlsym(gdi, "GdipCreateBitmapFromScan0");
        to_hicon = dlsym(gdi, "GdipCreateHICONFromBitmap");
        dispose = dlsym(gdi, "GdipDisposeImage");
        startup = dlsym(gdi, "GdiplusStartup");
        startup(&token, &input, NULL);
    }
    void *bitmap = NULL, *icon = NULL;
    if (from_scan0(side, side, 0, 0x26200A /* 32bpp ARGB */, NULL, &bitmap) == 0) {
        to_hicon(bitmap, &icon);
        dispose(bitmap);
    }
    return icon;
}

#define SHGFI_ICON 0x100
#define SHGFI_SMALLICON 0x1

/* Only hIcon, the first field of the caller's structure, is filled. */
uintptr_t SHGetFileInfo(const char *path, int attributes, void **info, int size, int flags)
{
    (void)path; (void)attributes; (void)size;
    if (!(flags & SHGFI_ICON))
        return 0;
    info[0] = blank_icon(flags & SHGFI_SMALLICON ? 16 : 32);
    return info[0] != NULL;
}

int ExtractIconEx(const char *file, int index, void **large, void **small, int count)
{
    (void)file; (void)index;
    for (int i = 0; i < count; i++) {
        if (large)
            large[i] = blank_icon(32);
        if (small)
            small[i] = blank_icon(16);
    }
    return count;
}

/* The icon is a libgdiplus image, made by blank_icon. */
int DestroyIcon(void *icon)
{
    return icon && dispose && dispose(icon) == 0;
}
