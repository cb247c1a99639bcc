/* Stand-in for the two Windows kernel32 functions that Solrovia.GMS_API calls through P/Invoke
 * (GetPrivateProfileString in GMS_Gate, ReadFile in OperatorRegister), so that its own code runs
 * unchanged under Mono. Solrovia.GMS_API.dll.config maps "kernel32" to this library.
 * Build: gcc -shared -fPIC -o libkernel32.so kernel32.c
 * Strings arrive as UTF-16 (CharSet.Unicode). Paths are Windows paths: backslashes become
 * slashes and each part of the path is matched without regard to case, as on Windows. */
#include <ctype.h>
#include <dirent.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

typedef uint16_t wchar16;

static void to_utf8(const wchar16 *in, char *out, size_t size)
{
    size_t n = 0;
    for (; in && *in && n + 4 < size; in++) {
        unsigned c = *in;
        if (c < 0x80) out[n++] = (char)c;
        else if (c < 0x800) { out[n++] = (char)(0xC0 | c >> 6); out[n++] = (char)(0x80 | (c & 0x3F)); }
        else { out[n++] = (char)(0xE0 | c >> 12); out[n++] = (char)(0x80 | ((c >> 6) & 0x3F)); out[n++] = (char)(0x80 | (c & 0x3F)); }
    }
    out[n] = 0;
}

/* Turns a Windows path into an existing Unix path, matching each part without regard to case. */
static void resolve_path(const char *win, char *out, size_t size)
{
    char path[4096];
    snprintf(path, sizeof path, "%s", win);
    for (char *p = path; *p; p++) if (*p == '\\') *p = '/';
    snprintf(out, size, "%s", path[0] == '/' ? "" : ".");
    for (char *part = strtok(path, "/"); part; part = strtok(NULL, "/")) {
        size_t len = strlen(out);
        snprintf(out + len, size - len, "/%s", part);
        if (access(out, F_OK) == 0) continue;
        out[len] = 0;
        DIR *dir = opendir(len ? out : "/");
        struct dirent *entry;
        const char *found = part;
        while (dir && (entry = readdir(dir)) != NULL)
            if (strcasecmp(entry->d_name, part) == 0) { found = entry->d_name; break; }
        snprintf(out + len, size - len, "/%s", found);
        if (dir) closedir(dir);
    }
}

static char *trim(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    char *end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = 0;
    return s;
}

/* Copies the value of key in [section] of the ini file (or the default) into value, at most
 * size-1 characters plus the terminator, and returns the number of characters copied. */
int GetPrivateProfileStringW(const wchar16 *section, const wchar16 *key, const wchar16 *defaultValue,
                             wchar16 *value, int size, const wchar16 *filePath)
{
    char sec[256], k[256], def[1024], file[4096], path[4096], line[2048], result[1024];
    to_utf8(section, sec, sizeof sec);
    to_utf8(key, k, sizeof k);
    to_utf8(defaultValue, def, sizeof def);
    to_utf8(filePath, file, sizeof file);
    resolve_path(file, path, sizeof path);
    snprintf(result, sizeof result, "%s", def);

    FILE *f = fopen(path, "r");
    int inSection = 0;
    while (f && fgets(line, sizeof line, f)) {
        char *l = trim(line);
        if (*l == '[') {
            char *close = strchr(l, ']');
            if (close) *close = 0;
            inSection = strcasecmp(trim(l + 1), sec) == 0;
        } else if (inSection && *l != ';') {
            char *eq = strchr(l, '=');
            if (!eq) continue;
            *eq = 0;
            if (strcasecmp(trim(l), k) == 0) { snprintf(result, sizeof result, "%s", trim(eq + 1)); break; }
        }
    }
    if (f) fclose(f);

    int n = 0;
    for (const unsigned char *p = (const unsigned char *)result; *p && n < size - 1; p++) value[n++] = *p;
    if (size > 0) value[n] = 0;
    return n;
}

int GetPrivateProfileString(const wchar16 *section, const wchar16 *key, const wchar16 *defaultValue,
                            wchar16 *value, int size, const wchar16 *filePath)
{
    return GetPrivateProfileStringW(section, key, defaultValue, value, size, filePath);
}

/* hFile is the file descriptor that Mono's FileStream.Handle gives on Unix. */
int ReadFile(intptr_t hFile, void *buffer, int count, int *bytesRead, int overlapped)
{
    ssize_t n = read((int)hFile, buffer, (size_t)count);
    if (bytesRead) *bytesRead = n < 0 ? 0 : (int)n;
    return n >= 0;
}
