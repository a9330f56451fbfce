/*
 * Stand-in for the Windows calls of FT8toThw under Mono on Linux, and for Turbo HAMLOG's
 * database engine Hamlog50.dll. It is not the real user32, kernel32 or Hamlog50: only the
 * entry points the program calls, doing their work on plain files.
 *
 *  kernel32 : GetPrivateProfileStringA / WritePrivateProfileStringA (INI files),
 *             SetSystemTime (reports the time asked for on stderr; this machine's clock stays).
 *  user32   : top-level windows are the files of a folder ($FT8TOTHW_WINDOWS, default
 *             /tmp/ft8tothw_windows), one a window, named by its handle = the pid of the process
 *             holding it (stubs/window.sh), holding its class and title on two lines.
 *             WM_COPYDATA sent to a window is appended to <handle>.copydata in that folder.
 *  Hamlog50 : records kept in the .hdb file given to HamlogOpen, one line a record, fields 1 to
 *             16 in THWVB_SetBuffer's numbering, separated by tabs.
 */
#include <ctype.h>
#include <dirent.h>
#include <errno.h>
#include <signal.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* ---------- paths: a backslash is a folder separator ---------- */
static void unix_path(const char *in, char *out, size_t size)
{
    size_t i;
    for (i = 0; in[i] && i + 1 < size; i++)
        out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = 0;
}

static char *read_all(const char *path, long *len)
{
    FILE *f = fopen(path, "rb");
    char *buf;
    *len = 0;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    *len = ftell(f);
    fseek(f, 0, SEEK_SET);
    buf = malloc(*len + 1);
    *len = (long)fread(buf, 1, *len, f);
    buf[*len] = 0;
    fclose(f);
    return buf;
}

static void trim(char *s)
{
    char *p = s;
    size_t n;
    while (*p == ' ' || *p == '\t') p++;
    memmove(s, p, strlen(p) + 1);
    n = strlen(s);
    while (n && (s[n - 1] == ' ' || s[n - 1] == '\t' || s[n - 1] == '\r' || s[n - 1] == '\n')) s[--n] = 0;
}

/* ---------- kernel32: INI files ---------- */
int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *ret,
                             int size, const char *file)
{
    char path[4096], line[4096], section[4096] = "";
    const char *value = def ? def : "";
    FILE *f;
    int n;
    unix_path(file, path, sizeof path);
    f = fopen(path, "r");
    if (f) {
        while (fgets(line, sizeof line, f)) {
            char *eq;
            trim(line);
            if (line[0] == '[') {
                char *end = strchr(line, ']');
                if (end) *end = 0;
                strcpy(section, line + 1);
                trim(section);
            } else if ((eq = strchr(line, '=')) != NULL && strcasecmp(section, app) == 0) {
                *eq = 0;
                trim(line);
                if (strcasecmp(line, key) == 0) {
                    static char found[4096];
                    strcpy(found, eq + 1);
                    trim(found);
                    value = found;
                    break;
                }
            }
        }
        fclose(f);
    }
    if (size <= 0) return 0;
    n = (int)strlen(value);
    if (n > size - 1) n = size - 1;
    memcpy(ret, value, n);
    ret[n] = 0;
    return n;
}

/* value NULL deletes the key */
int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    char path[4096], *text, *p, section[4096] = "";
    long len;
    int in_app = 0, done = 0;
    FILE *out;
    unix_path(file, path, sizeof path);
    text = read_all(path, &len);
    out = fopen(path, "w");
    if (!out) { free(text); return 0; }
    for (p = text; p && *p;) {
        char *nl = strchr(p, '\n'), line[4096], name[4096], *eq;
        size_t n = nl ? (size_t)(nl - p) : strlen(p);
        if (n >= sizeof line) n = sizeof line - 1;
        memcpy(line, p, n);
        line[n] = 0;
        p = nl ? nl + 1 : p + strlen(p);
        strcpy(name, line);
        trim(name);
        if (name[0] == '[') {
            if (in_app && !done && value) { fprintf(out, "%s=%s\r\n", key, value); done = 1; }
            char *end = strchr(name, ']');
            if (end) *end = 0;
            strcpy(section, name + 1);
            trim(section);
            in_app = strcasecmp(section, app) == 0;
        } else if (in_app && (eq = strchr(name, '=')) != NULL) {
            *eq = 0;
            trim(name);
            if (strcasecmp(name, key) == 0) {
                if (!done && value) fprintf(out, "%s=%s\r\n", key, value);
                done = 1;
                continue;
            }
        }
        fprintf(out, "%s\n", line);
    }
    if (!done && value) {
        if (!in_app) fprintf(out, "[%s]\r\n", app);
        fprintf(out, "%s=%s\r\n", key, value);
    }
    fclose(out);
    free(text);
    return 1;
}

typedef struct { short wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds; } SYSTEMTIME;

int SetSystemTime(const SYSTEMTIME *t)
{
    fprintf(stderr, "SetSystemTime: %04d-%02d-%02d %02d:%02d:%02d.%03d UTC\n", t->wYear, t->wMonth,
            t->wDay, t->wHour, t->wMinute, t->wSecond, t->wMilliseconds);
    return 1;
}

/* ---------- user32: windows ---------- */
static const char *window_dir(void)
{
    const char *d = getenv("FT8TOTHW_WINDOWS");
    return d && *d ? d : "/tmp/ft8tothw_windows";
}

/* class and title of a live window; 0 when there is none */
static int read_window(long hwnd, char *cls, char *title, size_t size)
{
    char path[4096], *text, *nl;
    long len;
    if (hwnd <= 0 || (kill((pid_t)hwnd, 0) != 0 && errno != EPERM)) return 0;
    snprintf(path, sizeof path, "%s/%ld", window_dir(), hwnd);
    text = read_all(path, &len);
    if (!text) return 0;
    nl = strchr(text, '\n');
    if (nl) *nl = 0;
    snprintf(cls, size, "%s", text);
    snprintf(title, size, "%s", nl ? nl + 1 : "");
    trim(title);
    free(text);
    return 1;
}

typedef int (*WNDENUMPROC)(intptr_t hwnd, intptr_t lparam);

int EnumWindows(WNDENUMPROC proc, intptr_t lparam)
{
    DIR *d = opendir(window_dir());
    struct dirent *e;
    char cls[1024], title[1024];
    if (!d) return 1;
    while ((e = readdir(d)) != NULL) {
        char *end;
        long hwnd = strtol(e->d_name, &end, 10);
        if (*end || !read_window(hwnd, cls, title, sizeof cls)) continue;
        if (!proc(hwnd, lparam)) break;
    }
    closedir(d);
    return 1;
}

int IsWindowVisible(intptr_t hwnd)
{
    char cls[1024], title[1024];
    return read_window((long)hwnd, cls, title, sizeof cls);
}

int GetWindowText(intptr_t hwnd, char *buf, int max)
{
    char cls[1024], title[1024];
    if (max <= 0) return 0;
    buf[0] = 0;
    if (!read_window((long)hwnd, cls, title, sizeof cls)) return 0;
    snprintf(buf, max, "%s", title);
    return (int)strlen(buf);
}

int GetWindowThreadProcessId(intptr_t hwnd, int *pid)
{
    if (pid) *pid = (int)hwnd;
    return (int)hwnd;
}

int FindWindowA(const char *cls_name, const char *title_name)
{
    DIR *d = opendir(window_dir());
    struct dirent *e;
    char cls[1024], title[1024];
    int found = 0;
    if (!d) return 0;
    while (!found && (e = readdir(d)) != NULL) {
        char *end;
        long hwnd = strtol(e->d_name, &end, 10);
        if (*end || !read_window(hwnd, cls, title, sizeof cls)) continue;
        if ((!cls_name || strcmp(cls, cls_name) == 0) && (!title_name || strcmp(title, title_name) == 0))
            found = (int)hwnd;
    }
    closedir(d);
    return found;
}

typedef struct { intptr_t dwData; int cbData; const char *lpData; } COPYDATASTRUCT;

int SendMessageA(int hwnd, int msg, intptr_t wparam, const COPYDATASTRUCT *cds)
{
    char path[4096], cls[1024], title[1024];
    FILE *f;
    size_t n;
    (void)wparam;
    if (msg != 74 || !cds || !read_window(hwnd, cls, title, sizeof cls)) return 0;
    snprintf(path, sizeof path, "%s/%d.copydata", window_dir(), hwnd);
    f = fopen(path, "ab");
    if (!f) return 0;
    n = cds->lpData ? strlen(cds->lpData) : 0;
    if (cds->cbData >= 0 && n > (size_t)cds->cbData) n = (size_t)cds->cbData;
    fprintf(f, "dwData=%ld cbData=%d\n", (long)cds->dwData, cds->cbData);
    if (n) fwrite(cds->lpData, 1, n, f);
    fputs("\n", f);
    fclose(f);
    return 1;
}

int SetForegroundWindow(int hwnd)
{
    char cls[1024], title[1024];
    return read_window(hwnd, cls, title, sizeof cls);
}

/* ---------- Hamlog50: Hamlog.hdb ---------- */
#define HANDLES 8
#define FIELDS 17
static struct { char path[4096]; char field[FIELDS][1024]; } db[HANDLES];

static int handle_ok(int th) { return th >= 0 && th < HANDLES; }

int SetDbsShare(int mode) { (void)mode; return 1; }
int InitHamlogDLL(void) { return 1; }
int DoneHamlogDLL(void) { return 1; }

int HamlogOpen(int th, const char *file, int mode)
{
    FILE *f;
    (void)mode;
    if (!handle_ok(th) || !file) return -1;
    unix_path(file, db[th].path, sizeof db[th].path);
    memset(db[th].field, 0, sizeof db[th].field);
    f = fopen(db[th].path, "ab");
    if (!f) return -1;
    fclose(f);
    return th;
}

int HamlogClose(int th, int mode)
{
    (void)mode;
    if (!handle_ok(th)) return -1;
    db[th].path[0] = 0;
    return 0;
}

int THWVB_SetBuffer(int th, const char *value, int field)
{
    char *p;
    if (!handle_ok(th) || field < 1 || field >= FIELDS) return -1;
    snprintf(db[th].field[field], sizeof db[th].field[field], "%s", value ? value : "");
    for (p = db[th].field[field]; *p; p++)
        if (*p == '\t' || *p == '\r' || *p == '\n') *p = ' ';
    trim(db[th].field[field]); /* a dbf field is space padded: its blanks are not kept */
    return 0;
}

int THWVB_GetBuffer(int th, char *buffer, int field)
{
    if (!handle_ok(th) || field < 1 || field >= FIELDS) return -1;
    snprintf(buffer, 255, "%s", db[th].field[field]);
    return (int)strlen(buffer);
}

int THW_append(int th, int fields, int mode)
{
    FILE *f;
    int i;
    (void)fields; (void)mode;
    if (!handle_ok(th) || !db[th].path[0] || !(f = fopen(db[th].path, "ab"))) return -1;
    for (i = 1; i < FIELDS; i++)
        fprintf(f, i < FIELDS - 1 ? "%s\t" : "%s\n", db[th].field[i]);
    fclose(f);
    return 0;
}

int dbf_rcount(int th)
{
    char *text, *p;
    long len;
    int n = 0;
    if (!handle_ok(th) || !(text = read_all(db[th].path, &len))) return 0;
    for (p = text; *p; p++)
        if (*p == '\n') n++;
    free(text);
    return n;
}

/* loads record recno (from 1) into the buffer */
int THW_read(int th, int recno)
{
    char *text, *p;
    long len;
    int n = 1, i;
    if (!handle_ok(th) || !(text = read_all(db[th].path, &len))) return -1;
    for (p = text; *p && n < recno; p++)
        if (*p == '\n') n++;
    if (n != recno || !*p) { free(text); return -1; }
    memset(db[th].field, 0, sizeof db[th].field);
    for (i = 1; i < FIELDS && *p && *p != '\n'; i++) {
        size_t k = strcspn(p, "\t\n");
        snprintf(db[th].field[i], sizeof db[th].field[i], "%.*s", (int)k, p);
        p += k;
        if (*p == '\t') p++;
    }
    free(text);
    return 0;
}
