/* Stand-in for the phone: the functions that the program calls in its coredll.dll and
 * BthUtil.dll, built as one native library (libhtcphone.so) that src/app.config maps every
 * spelling of those names to.
 *
 * The phone's state lives in a plain-text file named by the environment variable
 * HTC_PHONE_STATE (phone.state in the working directory without it), read at every call and
 * written after every change, so that it persists between runs:
 *   OEM <text>           the OEM info that SystemParametersInfo(SPI_GETOEMINFO) gives
 *   BTH <mode>           the Bluetooth radio: 0 off, 1 connectable, 2 discoverable
 *   RESETS <count>       soft resets asked for through KernelIoControl
 *   K <root>\<path>      a registry key, HKLM or HKCU
 *   V <type> <hex> <name>  a value of the key above it: its type, its exact bytes ("-" for
 *                        none) and its name, to the end of the line
 * Any other line (a comment, what SetHSDPA.EXE records) is kept as it is.
 * Registry strings arrive as UTF-8, as Mono passes a Declare without Unicode; key and value
 * names are compared without case and empty path parts are ignored, as on the phone. */
#define _GNU_SOURCE
#include <errno.h>
#include <spawn.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/wait.h>

extern char **environ;

#define HKCU ((int)0x80000001)
#define HKLM ((int)0x80000002)
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_INVALID_HANDLE 6
#define ERROR_INVALID_PARAMETER 87
#define ERROR_MORE_DATA 234
#define ERROR_NO_MORE_ITEMS 259
#define SPI_GETOEMINFO 258
#define IOCTL_HAL_REBOOT 0x101003C

typedef struct { char *key; char *name; int type; int len; unsigned char *data; } Value;

static char **keys, **others, **handles, oem[256];
static Value *values;
static int nkeys, nothers, nhandles, nvalues, bth, resets, last_error, cursor;

static const char *state_path(void)
{
    const char *p = getenv("HTC_PHONE_STATE");
    return p && *p ? p : "phone.state";
}

static void free_value(Value *v)
{
    free(v->key); free(v->name); free(v->data);
}

static void clear(void)
{
    for (int i = 0; i < nkeys; i++) free(keys[i]);
    for (int i = 0; i < nothers; i++) free(others[i]);
    for (int i = 0; i < nvalues; i++) free_value(&values[i]);
    nkeys = nothers = nvalues = bth = resets = 0;
    oem[0] = 0;
}

static void add_key(const char *path)
{
    keys = realloc(keys, (nkeys + 1) * sizeof *keys);
    keys[nkeys++] = strdup(path);
}

static void add_value(const char *key, const char *name, int type, const unsigned char *data, int len)
{
    values = realloc(values, (nvalues + 1) * sizeof *values);
    Value *v = &values[nvalues++];
    v->key = strdup(key); v->name = strdup(name); v->type = type; v->len = len;
    v->data = malloc(len ? len : 1);
    memcpy(v->data, data, len);
}

static void load(void)
{
    char line[8192], *key = NULL;
    FILE *f = fopen(state_path(), "r");
    clear();
    if (!f) return;
    while (fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        if (!strncmp(line, "OEM ", 4)) snprintf(oem, sizeof oem, "%s", line + 4);
        else if (!strncmp(line, "BTH ", 4)) bth = atoi(line + 4);
        else if (!strncmp(line, "RESETS ", 7)) resets = atoi(line + 7);
        else if (!strncmp(line, "K ", 2)) { add_key(line + 2); key = keys[nkeys - 1]; }
        else if (!strncmp(line, "V ", 2) && key) {
            char *hex = strchr(line + 2, ' '), *end;
            if (!hex) continue;
            end = strchr(++hex, ' ');
            if (!end) end = hex + strlen(hex);
            unsigned char data[4096];
            int len = *hex == '-' ? 0 : (int)(end - hex) / 2;
            if (len > (int)sizeof data) len = sizeof data;
            for (int i = 0; i < len; i++) sscanf(hex + 2 * i, "%2hhx", &data[i]);
            const char *name = *end ? end + 1 : end;
            add_value(key, name, atoi(line + 2), data, len);
        } else {
            others = realloc(others, (nothers + 1) * sizeof *others);
            others[nothers++] = strdup(line);
        }
    }
    fclose(f);
}

static void save(void)
{
    FILE *f = fopen(state_path(), "w");
    if (!f) return;
    for (int i = 0; i < nothers; i++) fprintf(f, "%s\n", others[i]);
    fprintf(f, "OEM %s\nBTH %d\nRESETS %d\n", oem, bth, resets);
    for (int k = 0; k < nkeys; k++) {
        fprintf(f, "K %s\n", keys[k]);
        for (int i = 0; i < nvalues; i++) {
            if (strcasecmp(values[i].key, keys[k])) continue;
            fprintf(f, "V %d ", values[i].type);
            if (!values[i].len) fputc('-', f);
            for (int b = 0; b < values[i].len; b++) fprintf(f, "%02x", values[i].data[b]);
            fprintf(f, " %s\n", values[i].name);
        }
    }
    fclose(f);
}

/* The key that a handle names, or NULL. */
static const char *handle_path(int h)
{
    if (h == HKCU) return "HKCU";
    if (h == HKLM) return "HKLM";
    if (h < 1 || h > nhandles) return NULL;
    return handles[h - 1];
}

/* The full path of sub below the key of h, empty parts left out; NULL for a bad handle. */
static char *join(int h, const char *sub)
{
    const char *base = handle_path(h);
    if (!base) return NULL;
    char *path = malloc(strlen(base) + (sub ? strlen(sub) : 0) + 2), *copy = strdup(sub ? sub : "");
    strcpy(path, base);
    for (char *part = strtok(copy, "\\"); part; part = strtok(NULL, "\\"))
        strcat(strcat(path, "\\"), part);
    free(copy);
    return path;
}

static int find_key(const char *path)
{
    if (!strchr(path, '\\')) return nkeys; /* a root always stands */
    for (int i = 0; i < nkeys; i++)
        if (!strcasecmp(keys[i], path)) return i;
    return -1;
}

static Value *find_value(const char *key, const char *name)
{
    for (int i = 0; i < nvalues; i++)
        if (!strcasecmp(values[i].key, key) && !strcasecmp(values[i].name, name ? name : "")) return &values[i];
    return NULL;
}

static int new_handle(char *path)
{
    handles = realloc(handles, (nhandles + 1) * sizeof *handles);
    handles[nhandles++] = path;
    return nhandles;
}

int RegOpenKeyExW(int hKey, const char *subKey, int options, int sam, int64_t *result)
{
    load();
    char *path = join(hKey, subKey);
    if (!path) return ERROR_INVALID_HANDLE;
    if (find_key(path) < 0) { free(path); return ERROR_FILE_NOT_FOUND; }
    *result = new_handle(path);
    return 0;
}

int RegCreateKeyExW(int hKey, const char *subKey, int reserved, const char *cls, int options, int sam,
                    int *security, int *result, int *disposition)
{
    load();
    char *path = join(hKey, subKey);
    if (!path) return ERROR_INVALID_HANDLE;
    *disposition = find_key(path) < 0 ? 1 : 2;
    for (char *p = strchr(path, '\\'); p; p = strchr(p + 1, '\\')) {
        *p = 0;
        if (find_key(path) < 0) add_key(path);
        *p = '\\';
    }
    if (find_key(path) < 0) add_key(path);
    save();
    *result = new_handle(path);
    return 0;
}

int RegCloseKey(int hKey)
{
    if (!handle_path(hKey)) return ERROR_INVALID_HANDLE;
    if (hKey > 0) { free(handles[hKey - 1]); handles[hKey - 1] = NULL; }
    return 0;
}

int RegFlushKey(int hKey)
{
    return handle_path(hKey) ? 0 : ERROR_INVALID_HANDLE; /* every change is saved at once */
}

int RegQueryValueEx(int hKey, const char *name, int reserved, int *type, unsigned char *data, int *size)
{
    load();
    const char *key = handle_path(hKey);
    if (!key) return ERROR_INVALID_HANDLE;
    Value *v = find_value(key, name);
    if (!v) return ERROR_FILE_NOT_FOUND;
    if (type) *type = v->type;
    int room = size ? *size : 0;
    if (size) *size = v->len;
    if (!data) return 0;
    if (room < v->len) return ERROR_MORE_DATA;
    memcpy(data, v->data, v->len);
    return 0;
}

int RegSetValueEx(int hKey, const char *name, int reserved, int type, const unsigned char *data, int size)
{
    load();
    const char *key = handle_path(hKey);
    if (!key) return ERROR_INVALID_HANDLE;
    if (size < 0 || (size && !data)) return ERROR_INVALID_PARAMETER;
    Value *v = find_value(key, name);
    if (v) {
        v->type = type; v->len = size;
        v->data = realloc(v->data, size ? size : 1);
        memcpy(v->data, data, size);
    } else add_value(key, name ? name : "", type, data, size);
    save();
    return 0;
}

int RegDeleteValueW(int hKey, const char *name)
{
    load();
    const char *key = handle_path(hKey);
    if (!key) return ERROR_INVALID_HANDLE;
    Value *v = find_value(key, name);
    if (!v) return ERROR_FILE_NOT_FOUND;
    free_value(v);
    *v = values[--nvalues];
    save();
    return 0;
}

/* Whether key is the n-character path, or one of its subkeys. */
static int at_or_below(const char *key, const char *path, size_t n)
{
    return !strncasecmp(key, path, n) && (!key[n] || key[n] == '\\');
}

/* Deletes the key below hKey with all its subkeys and values. */
int RegDeleteKeyW(int hKey, const char *subKey)
{
    load();
    char *path = join(hKey, subKey);
    if (!path) return ERROR_INVALID_HANDLE;
    size_t n = strlen(path);
    if (!strchr(path, '\\') || find_key(path) < 0) { free(path); return ERROR_FILE_NOT_FOUND; }
    for (int i = nkeys - 1; i >= 0; i--)
        if (at_or_below(keys[i], path, n)) {
            free(keys[i]);
            memmove(&keys[i], &keys[i + 1], (--nkeys - i) * sizeof *keys);
        }
    for (int i = nvalues - 1; i >= 0; i--)
        if (at_or_below(values[i].key, path, n)) {
            free_value(&values[i]);
            values[i] = values[--nvalues];
        }
    free(path);
    save();
    return 0;
}

/* Gives the index-th direct subkey of hKey, in stored order, into the caller's buffer. */
int RegEnumKeyExW(int hKey, int index, char *name, int *nameSize, int reserved, char *cls, int *clsSize,
                  void *lastWrite)
{
    load();
    const char *key = handle_path(hKey);
    if (!key) return ERROR_INVALID_HANDLE;
    if (!name || !nameSize || index < 0) return ERROR_INVALID_PARAMETER;
    size_t n = strlen(key);
    for (int i = 0; i < nkeys; i++) {
        if (strncasecmp(keys[i], key, n) || keys[i][n] != '\\' || strchr(keys[i] + n + 1, '\\')) continue;
        if (index--) continue;
        const char *child = keys[i] + n + 1;
        if ((int)strlen(child) >= *nameSize) { *nameSize = strlen(child) + 1; return ERROR_MORE_DATA; }
        strcpy(name, child);
        *nameSize = strlen(child);
        if (cls && clsSize && *clsSize > 0) { *cls = 0; *clsSize = 0; }
        return 0;
    }
    return ERROR_NO_MORE_ITEMS;
}

int SystemParametersInfo(int action, int param, unsigned char *buffer, int winIni)
{
    if (action != SPI_GETOEMINFO || !buffer) { last_error = ERROR_INVALID_PARAMETER; return 0; }
    load();
    for (int i = 0; i + 1 < param; i += 2) { /* ASCII text as UTF-16, with its terminator */
        buffer[i] = i / 2 < (int)strlen(oem) ? oem[i / 2] : 0;
        buffer[i + 1] = 0;
    }
    return 1;
}

int KernelIoControl(int code, void *in, int inSize, void *out, int outSize, int *returned)
{
    if (code != IOCTL_HAL_REBOOT) { last_error = 50; return 0; } /* ERROR_NOT_SUPPORTED */
    load();
    resets++;
    save();
    fprintf(stderr, "phone stand-in: soft reset\n");
    if (returned) *returned = 0;
    return 1;
}

typedef struct {
    int cbSize, fMask;
    void *hwnd;
    uint16_t *lpVerb, *lpFile, *lpParameters, *lpDirectory;
    int nShow;
    void *hInstApp, *lpIDList, *lpClass, *hkeyClass;
    int dwHotKey;
    void *hIcon, *hProcess;
} SHELLEXECUTEINFO;

/* UTF-16 text as narrow text, backslashes read as slashes. */
static char *narrow(const uint16_t *text, int slashes)
{
    int n = 0;
    while (text && text[n]) n++;
    char *s = malloc(n + 1);
    for (int i = 0; i < n; i++) s[i] = text[i] == '\\' && slashes ? '/' : text[i] < 128 ? (char)text[i] : '?';
    s[n] = 0;
    return s;
}

/* Starts lpFile with lpParameters and waits for it. A failure's code is also left in errno, where
 * Mono keeps the last error of a call declared with SetLastError. */
int ShellExecuteEx(SHELLEXECUTEINFO *info)
{
    if (!info || !info->lpFile) { errno = last_error = ERROR_INVALID_PARAMETER; return 0; }
    char *file = narrow(info->lpFile, 1), *params = narrow(info->lpParameters, 0), *argv[64] = { file };
    int argc = 1, status;
    pid_t pid;
    for (char *arg = strtok(params, " "); arg && argc < 63; arg = strtok(NULL, " ")) argv[argc++] = arg;
    argv[argc] = NULL;
    int rc = posix_spawn(&pid, file, NULL, NULL, argv, environ);
    if (!rc) waitpid(pid, &status, 0);
    free(file);
    free(params);
    if (rc) { errno = last_error = rc == ENOENT ? ERROR_FILE_NOT_FOUND : rc == EACCES ? 5 : rc; return 0; }
    return 1;
}

void *LocalAlloc(int flags, int size)
{
    return flags & 0x40 ? calloc(1, size) : malloc(size);
}

void *LocalFree(void *memory)
{
    free(memory);
    return NULL;
}

int GetLastError(void) { return last_error; }

/* The wait cursor: a handle is the cursor's id, and the desktop keeps its own pointer. */
int LoadCursor(int module, int id) { return id; }

int SetCursor(int handle)
{
    int previous = cursor;
    cursor = handle;
    return previous;
}

int BthGetMode(int *mode)
{
    load();
    *mode = bth;
    return 0;
}

int BthSetMode(int mode)
{
    if (mode < 0 || mode > 2) return ERROR_INVALID_PARAMETER;
    load();
    bth = mode;
    save();
    return 0;
}
