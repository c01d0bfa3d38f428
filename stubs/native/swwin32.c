/* Stand-in for the Windows DLLs (kernel32, user32, shell32, shfolder, mpr, oleaut32) that the code calls through Declare/DllImport, for Mono on Linux. */
#include <ctype.h>
#include <dirent.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <unistd.h>
#include <spawn.h>

extern char **environ;

/* ---- paths: drive letters and backslashes of Windows paths, names matched without case ---- */

static const char *windir(void)
{
    static char dir[1024];
    const char *w = getenv("WINDIR");
    if (w && *w) snprintf(dir, sizeof dir, "%s", w);
    else snprintf(dir, sizeof dir, "%s/.windows", getenv("HOME") ? getenv("HOME") : "/tmp");
    mkdir(dir, 0755);
    return dir;
}

static void unixpath(const char *in, char *out, size_t n)
{
    char tmp[4096], *p, *save = NULL;
    if (!strchr(in, '\\') && !strchr(in, '/')) { snprintf(tmp, sizeof tmp, "%s/%s", windir(), in); in = tmp; }
    else {
        if (isalpha((unsigned char)in[0]) && in[1] == ':') in += 2;
        snprintf(tmp, sizeof tmp, "%s", in);
    }
    for (p = tmp; *p; p++) if (*p == '\\') *p = '/';
    snprintf(out, n, "%s", tmp[0] == '/' ? "/" : "");
    for (p = strtok_r(tmp, "/", &save); p; p = strtok_r(NULL, "/", &save)) {
        size_t len = strlen(out);
        struct stat st;
        snprintf(out + len, n - len, "%s%s", (len && out[len - 1] != '/') ? "/" : "", p);
        if (stat(out, &st) != 0) {
            DIR *d;
            struct dirent *e;
            out[len] = 0;
            d = opendir(len ? out : ".");
            if (d) {
                while ((e = readdir(d)) && strcasecmp(e->d_name, p) != 0) ;
                if (e) p = e->d_name;
                snprintf(out + len, n - len, "%s%s", (len && out[len - 1] != '/') ? "/" : "", p);
                closedir(d);
            } else snprintf(out + len, n - len, "%s%s", (len && out[len - 1] != '/') ? "/" : "", p);
        }
    }
}

/* ---- ini files ---- */

typedef struct { char **l; int n; int crlf; } lines_t;

static void trim(char *s)
{
    char *b = s, *e;
    while (*b == ' ' || *b == '\t') b++;
    memmove(s, b, strlen(b) + 1);
    e = s + strlen(s);
    while (e > s && (e[-1] == ' ' || e[-1] == '\t' || e[-1] == '\r' || e[-1] == '\n')) *--e = 0;
}

static int load(const char *file, lines_t *f)
{
    char path[4096], buf[65536];
    FILE *fp;
    unixpath(file, path, sizeof path);
    f->l = NULL; f->n = 0; f->crlf = 1;
    if (!(fp = fopen(path, "rb"))) return 0;
    f->crlf = 0;
    while (fgets(buf, sizeof buf, fp)) {
        size_t k = strlen(buf);
        if (k && buf[k - 1] == '\n') { buf[--k] = 0; if (k && buf[k - 1] == '\r') { buf[--k] = 0; f->crlf = 1; } }
        if (!f->n && !strncmp(buf, "\xEF\xBB\xBF", 3)) memmove(buf, buf + 3, strlen(buf + 3) + 1);   /* UTF-8 mark */
        f->l = realloc(f->l, (f->n + 1) * sizeof *f->l);
        f->l[f->n++] = strdup(buf);
    }
    fclose(fp);
    return 1;
}

static void release(lines_t *f) { while (f->n) free(f->l[--f->n]); free(f->l); }

/* section name of line i, or NULL; copied into out */
static int is_section(const char *line, char *out, size_t n)
{
    char t[65536]; char *e;
    snprintf(t, sizeof t, "%s", line); trim(t);
    if (t[0] != '[' || !(e = strchr(t, ']'))) return 0;
    *e = 0; snprintf(out, n, "%s", t + 1); trim(out);
    return 1;
}

/* key of line (left of '='), or 0 when the line holds no entry */
static int is_key(const char *line, char *key, size_t n)
{
    char t[65536]; char *eq;
    snprintf(t, sizeof t, "%s", line); trim(t);
    if (!t[0] || t[0] == ';' || t[0] == '[' || !(eq = strchr(t, '='))) return 0;
    *eq = 0; snprintf(key, n, "%s", t); trim(key);
    return 1;
}

/* first and end line of a section's body, -1 when missing */
static int find_section(lines_t *f, const char *sec, int *end)
{
    char name[4096]; int i, start = -1;
    for (i = 0; i < f->n; i++)
        if (is_section(f->l[i], name, sizeof name)) {
            if (start >= 0) { *end = i; return start; }
            if (!strcasecmp(name, sec)) start = i + 1;
        }
    *end = f->n;
    return start;
}

static int find_key(lines_t *f, int start, int end, const char *key)
{
    char k[4096];
    for (int i = start; i < end; i++) if (is_key(f->l[i], k, sizeof k) && !strcasecmp(k, key)) return i;
    return -1;
}

/* copies a list of names as Windows does: each ends in NUL, the list in a second NUL */
static unsigned copy_list(char **names, int cnt, char *ret, unsigned size)
{
    unsigned pos = 0;
    if (size < 2) { if (size) ret[0] = 0; return 0; }
    for (int i = 0; i < cnt; i++) {
        size_t k = strlen(names[i]);
        if (pos + k + 1 > size - 1) {
            size_t fit = size - 2 - pos;
            memcpy(ret + pos, names[i], fit);
            ret[size - 2] = 0; ret[size - 1] = 0;
            return size - 2;
        }
        memcpy(ret + pos, names[i], k + 1);
        pos += k + 1;
    }
    ret[pos] = 0;
    return pos;
}

unsigned GetPrivateProfileStringA(const char *sec, const char *key, const char *def, char *ret, unsigned size, const char *file)
{
    lines_t f; char name[4096], val[65536];
    const char *v = NULL;
    unsigned k;
    int start, end, i, cnt = 0;
    char **names;
    if (!ret || !size) return 0;
    load(file ? file : "win.ini", &f);
    names = calloc(f.n + 1, sizeof *names);
    if (!sec) {
        for (i = 0; i < f.n; i++) if (is_section(f.l[i], name, sizeof name)) names[cnt++] = strdup(name);
    } else if ((start = find_section(&f, sec, &end)) >= 0) {
        if (!key) {
            for (i = start; i < end; i++) if (is_key(f.l[i], name, sizeof name)) names[cnt++] = strdup(name);
        } else if ((i = find_key(&f, start, end, key)) >= 0) {
            snprintf(val, sizeof val, "%s", strchr(f.l[i], '=') + 1); trim(val);
            k = strlen(val);
            if (k >= 2 && (val[0] == '"' || val[0] == '\'') && val[k - 1] == val[0]) { val[k - 1] = 0; memmove(val, val + 1, k - 1); }
            v = val;
        }
    }
    if (!sec || (sec && !key)) {
        k = copy_list(names, cnt, ret, size);
        while (cnt) free(names[--cnt]);
        free(names); release(&f);
        return k;
    }
    free(names); release(&f);
    if (!v) { snprintf(val, sizeof val, "%s", def ? def : ""); k = strlen(val); while (k && val[k - 1] == ' ') val[--k] = 0; v = val; }
    k = strlen(v);
    if (k > size - 1) k = size - 1;
    memcpy(ret, v, k); ret[k] = 0;
    return k;
}

int WritePrivateProfileStringA(const char *sec, const char *key, const char *str, const char *file)
{
    lines_t f; char path[4096], line[65536];
    int start, end, i, last;
    FILE *fp;
    if (!sec || !file) return 0;
    load(file, &f);
    start = find_section(&f, sec, &end);
    if (!key) {                                   /* remove the whole section */
        if (start >= 0) { for (i = start - 1; i < end; i++) free(f.l[i]); memmove(f.l + start - 1, f.l + end, (f.n - end) * sizeof *f.l); f.n -= end - start + 1; }
    } else if (!str) {                            /* remove one entry */
        if (start >= 0 && (i = find_key(&f, start, end, key)) >= 0) { free(f.l[i]); memmove(f.l + i, f.l + i + 1, (f.n - i - 1) * sizeof *f.l); f.n--; }
    } else {
        f.l = realloc(f.l, (f.n + 3) * sizeof *f.l);
        if (start < 0) {
            if (f.n && f.l[f.n - 1][0]) f.l[f.n++] = strdup("");
            snprintf(line, sizeof line, "[%s]", sec);
            f.l[f.n++] = strdup(line);
            start = end = f.n;
        }
        if ((i = find_key(&f, start, end, key)) >= 0) {
            char k[4096]; is_key(f.l[i], k, sizeof k);
            snprintf(line, sizeof line, "%s=%s", k, str);
            free(f.l[i]); f.l[i] = strdup(line);
        } else {
            for (last = end; last > start; last--) { snprintf(line, sizeof line, "%s", f.l[last - 1]); trim(line); if (line[0]) break; }
            snprintf(line, sizeof line, "%s=%s", key, str);
            memmove(f.l + last + 1, f.l + last, (f.n - last) * sizeof *f.l);
            f.l[last] = strdup(line); f.n++;
        }
    }
    unixpath(file, path, sizeof path);
    if (!(fp = fopen(path, "wb"))) { release(&f); return 0; }
    for (i = 0; i < f.n; i++) fprintf(fp, "%s%s", f.l[i], f.crlf ? "\r\n" : "\n");
    fclose(fp); release(&f);
    return 1;
}

static unsigned copy_dir(const char *d, char *buf, unsigned size)
{
    unsigned k = strlen(d);
    if (k + 1 > size) return k + 1;
    memcpy(buf, d, k + 1);
    return k;
}

unsigned GetWindowsDirectoryA(char *buf, unsigned size) { return copy_dir(windir(), buf, size); }

unsigned GetSystemDirectoryA(char *buf, unsigned size)
{
    char d[1100];
    snprintf(d, sizeof d, "%s/system32", windir());
    return copy_dir(d, buf, size);
}

/* every drive is this machine's one volume: its serial is a hash of /etc/machine-id, as Windows keeps one per volume */
int GetVolumeInformationA(const char *root, char *name, unsigned nsize, unsigned *serial, unsigned *maxlen, unsigned *flags, char *fs, unsigned fsize)
{
    char id[256] = "", path[4096]; unsigned h = 2166136261u, i; struct stat st; FILE *fp;
    unixpath(root ? root : "\\", path, sizeof path);
    if (stat(path, &st) != 0) return 0;
    if (!(fp = fopen("/etc/machine-id", "r")) && !(fp = fopen("/var/lib/dbus/machine-id", "r"))) return 0;
    if (!fgets(id, sizeof id, fp)) id[0] = 0;
    fclose(fp);
    for (i = 0; id[i] && id[i] != '\n'; i++) h = (h ^ (unsigned char)id[i]) * 16777619u;
    if (name && nsize) name[0] = 0;
    if (serial) *serial = h;
    if (maxlen) *maxlen = 255;
    if (flags) *flags = 0x0000000F;   /* case-sensitive search, case-preserved, unicode names, ACLs */
    if (fs && fsize) snprintf(fs, fsize, "NTFS");
    return 1;
}
int GetVolumeInformation(const char *root, char *name, unsigned nsize, unsigned *serial, unsigned *maxlen, unsigned *flags, char *fs, unsigned fsize)
{ return GetVolumeInformationA(root, name, nsize, serial, maxlen, flags, fs, fsize); }

/* ---- shfolder / shell32 ---- */

int SHGetFolderPathA(void *hwnd, int folder, void *token, int flags, char *path)
{
    const char *p = getenv("ProgramFiles");
    if ((folder & 0xff) != 0x26) return (int)0x80004005;   /* only CSIDL_PROGRAM_FILES is asked for: E_FAIL else */
    snprintf(path, 260, "%s", p && *p ? p : "/opt");
    return 0;
}

intptr_t ShellExecuteA(void *hwnd, const char *op, const char *file, const char *params, const char *dir, int show)
{
    char path[4096]; pid_t pid; struct stat st;
    char *argv[] = { (char *)"xdg-open", path, NULL };
    if (!file) return 2;
    unixpath(file, path, sizeof path);
    if (stat(path, &st) != 0 && !strstr(file, "://")) return 2;            /* ERROR_FILE_NOT_FOUND */
    if (op && !strcasecmp(op, "print")) argv[0] = (char *)"lp";
    if (strstr(file, "://")) snprintf(path, sizeof path, "%s", file);
    return posix_spawnp(&pid, argv[0], NULL, NULL, argv, environ) == 0 ? 42 : 31;  /* >32 ok, SE_ERR_NOASSOC */
}

intptr_t SHGetFileInfo(const char *path, unsigned attr, void *info, unsigned size, unsigned flags) { return 0; }
void *SHBrowseForFolder(void *bi) { return NULL; }
unsigned SHGetPathFromIDList(void *pidl, char *path) { return 0; }

/* ---- mpr: no drive is a network redirection here ---- */

unsigned WNetGetConnectionA(const char *local, char *remote, unsigned *len) { return 2250; }  /* ERROR_NOT_CONNECTED */

/* ---- oleaut32 ---- */

int VariantClear(void *v) { if (v) memset(v, 0, 16); return 0; }

/* ---- user32: windows of Mono's Windows Forms are not Win32 windows; these answer as for no change ---- */

int SetWindowPos(intptr_t h, intptr_t after, int x, int y, int cx, int cy, unsigned flags) { return 1; }
intptr_t GetSystemMenu(intptr_t h, int revert) { return 0; }
int EnableMenuItem(intptr_t menu, unsigned id, unsigned enable) { return -1; }
intptr_t SendMessage(intptr_t h, unsigned msg, intptr_t w, intptr_t l) { return 0; }
intptr_t SendMessageA(intptr_t h, unsigned msg, intptr_t w, intptr_t l) { return 0; }
intptr_t SendMessageW(intptr_t h, unsigned msg, intptr_t w, intptr_t l) { return 0; }
int ShowWindow(intptr_t h, int cmd) { return 0; }
short GetKeyState(int key) { return 0; }
unsigned GetWindowThreadProcessId(intptr_t h, unsigned *pid) { if (pid) *pid = 0; return 0; }
unsigned GetGuiResources(intptr_t proc, unsigned flags) { return 0; }
int DestroyIcon(intptr_t icon) { return 1; }
long GetWindowLong(intptr_t h, int index) { return 0; }
long GetWindowLongA(intptr_t h, int index) { return 0; }
long GetWindowLongW(intptr_t h, int index) { return 0; }
int GetSystemMetrics(int index) { return index == 2 || index == 3 ? 17 : 0; }  /* SM_CXVSCROLL, SM_CYHSCROLL */
