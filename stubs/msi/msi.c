/* Stand-in for Windows Installer (msi.dll), which is not to be had here: the least of it that the
 * WiX DTF package (Microsoft.Deployment.WindowsInstaller) calls when an installer custom action
 * reads and sets its session's properties and writes to the install log. Each session handle has
 * its own property table, filled by whoever holds the handle (a test, as the installer would) and
 * read back after the action; log records are written to standard error. A custom action runs as
 * an immediate one: no deferred, rollback or commit mode is reported.
 * Microsoft.Deployment.WindowsInstaller.dll.config maps "msi.dll" to this library under Mono.
 * Build: gcc -shared -fPIC -o libmsi.so msi.c
 * Strings arrive as UTF-16 (CharSet.Unicode). */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef uint16_t wchar16;
enum { ERROR_SUCCESS = 0, ERROR_INVALID_HANDLE = 6, ERROR_INVALID_PARAMETER = 87, ERROR_MORE_DATA = 234 };
enum { FIRST_RECORD_HANDLE = 0x100000, INSTALLMESSAGE_ERROR = 0x01000000 };

struct entry { int handle; wchar16 *name, *value; struct entry *next; };
static struct entry *properties;     /* session properties and record fields (name = field number) */
static int next_record = FIRST_RECORD_HANDLE;

static size_t wlen(const wchar16 *s) { size_t n = 0; while (s && s[n]) n++; return n; }
static int wsame(const wchar16 *a, const wchar16 *b) { size_t n = wlen(a); return n == wlen(b) && memcmp(a, b, n * 2) == 0; }
static wchar16 *wdup(const wchar16 *s) { size_t n = wlen(s); wchar16 *d = malloc((n + 1) * 2); memcpy(d, s, n * 2); d[n] = 0; return d; }

static struct entry **find(int handle, const wchar16 *name)
{
    struct entry **e = &properties;
    while (*e && !((*e)->handle == handle && wsame((*e)->name, name))) e = &(*e)->next;
    return e;
}

static void put(int handle, const wchar16 *name, const wchar16 *value)
{
    struct entry **e = find(handle, name);
    if (*e) { struct entry *old = *e; *e = old->next; free(old->name); free(old->value); free(old); }
    if (!value || !value[0]) return;   /* an empty value removes the property */
    struct entry *n = malloc(sizeof *n);
    n->handle = handle; n->name = wdup(name); n->value = wdup(value); n->next = properties; properties = n;
}

static void field_name(unsigned field, wchar16 *out) { char s[16]; snprintf(s, sizeof s, "#%u", field); for (int i = 0; ; i++) if (!(out[i] = (unsigned char)s[i])) break; }

unsigned MsiSetProperty(int hInstall, const wchar16 *szName, const wchar16 *szValue)
{
    if (!hInstall) return ERROR_INVALID_HANDLE;
    if (!szName || !szName[0]) return ERROR_INVALID_PARAMETER;
    put(hInstall, szName, szValue);
    return ERROR_SUCCESS;
}

/* As Windows: *pcch is the buffer's size in characters; too small a buffer gives ERROR_MORE_DATA
 * with the value's length in *pcch. A property never set reads as "". */
unsigned MsiGetProperty(int hInstall, const wchar16 *szName, wchar16 *szValueBuf, unsigned *pcch)
{
    if (!hInstall) return ERROR_INVALID_HANDLE;
    struct entry *e = *find(hInstall, szName);
    const wchar16 *value = e ? e->value : NULL;
    size_t n = wlen(value);
    if (!szValueBuf || n >= *pcch) { *pcch = (unsigned)n; return ERROR_MORE_DATA; }
    if (n) memcpy(szValueBuf, value, n * 2);
    szValueBuf[n] = 0;
    *pcch = (unsigned)n;
    return ERROR_SUCCESS;
}

int MsiGetMode(int hInstall, unsigned eRunMode) { return 0; }

int MsiCreateRecord(unsigned cParams) { return next_record++; }

unsigned MsiRecordGetFieldCount(int hRecord) { return 0; }

unsigned MsiRecordSetString(int hRecord, unsigned iField, const wchar16 *szValue)
{
    wchar16 name[16];
    if (hRecord < FIRST_RECORD_HANDLE) return ERROR_INVALID_HANDLE;
    field_name(iField, name);
    put(hRecord, name, szValue);
    return ERROR_SUCCESS;
}

/* Writes the record's text (field 0) to the install log, here standard error. */
int MsiProcessMessage(int hInstall, unsigned eMessageType, int hRecord)
{
    wchar16 name[16];
    field_name(0, name);
    struct entry *e = *find(hRecord, name);
    fputs((eMessageType & 0xFF000000) == INSTALLMESSAGE_ERROR ? "MSI error: " : "MSI log: ", stderr);
    for (const wchar16 *c = e ? e->value : NULL; c && *c; c++) fputc(*c < 0x80 ? *c : '?', stderr);
    fputc('\n', stderr);
    return 1;   /* IDOK */
}

/* Closing a handle drops what it holds: a record's fields, a session's properties. */
unsigned MsiCloseHandle(int hAny)
{
    struct entry **e = &properties;
    while (*e) {
        if ((*e)->handle == hAny) { struct entry *old = *e; *e = old->next; free(old->name); free(old->value); free(old); }
        else e = &(*e)->next;
    }
    return ERROR_SUCCESS;
}
