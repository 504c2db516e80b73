/*
 * Stand-in for the Windows API (advapi32, kernel32, shell32, shlwapi, user32, wintrust) under Mono,
 * written from the program's own P/Invoke declarations in the built files of 001_AlteRix/src.
 * Mono maps those DLL names to this library (libwinapi.so) through the <dllmap> lines in
 * AlteRix.exe.config. It exports only the entry names that those declarations use, with the
 * string marshalling Mono gives each of them on Linux: CharSet.Unicode / LPWStr -> UTF-16,
 * CharSet.Ansi / CharSet.Auto / LPTStr / VB "Declare" / "Declare Auto" -> UTF-8.
 *
 * - Registry: a real store on disk, one text file per root (HKEY_LOCAL_MACHINE.txt,
 *   HKEY_CURRENT_USER.txt, HKEY_CLASSES_ROOT.txt, HKEY_USERS.txt) in $ALTERIX_REGISTRY_DIR
 *   (default $HOME/.alterix/registry). The format is in the README and at store_parse below.
 * - INI files, file search, attributes, long paths, folder paths, command lines and
 *   SHFileOperation(FO_DELETE) work on this machine's files; a backslash in a path is read as '/'
 *   and a drive letter is dropped.
 * - What has no meaning here (icons, system menu, trust check, service status, ShellExecute,
 *   indirect strings) returns the documented failure value.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <errno.h>
#include <fcntl.h>
#include <dirent.h>
#include <ftw.h>
#include <limits.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>
#include <wctype.h>

#define API __attribute__((visibility("default")))
typedef uint16_t WCHAR;

#define ERROR_SUCCESS 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_PATH_NOT_FOUND 3
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_HANDLE 6
#define ERROR_NO_MORE_FILES 18
#define ERROR_INVALID_PARAMETER 87
#define ERROR_CALL_NOT_IMPLEMENTED 120
#define ERROR_MORE_DATA 234
#define ERROR_NO_MORE_ITEMS 259
#define ERROR_KEY_DELETED 1018
#define ERROR_TIMEOUT 1460
#define REG_SZ 1
#define REG_EXPAND_SZ 2
#define REG_BINARY 3
#define REG_DWORD 4
#define REG_MULTI_SZ 7
#define REG_QWORD 11

/* ---------- text helpers ---------- */

static size_t wlen(const WCHAR *s) { size_t n = 0; while (s[n]) n++; return n; }

/* UTF-16 (n units) -> new UTF-8 string; *outlen gets its byte length (embedded NULs kept). */
static char *u16to8n(const WCHAR *s, size_t n, size_t *outlen)
{
    char *o = malloc(n * 3 + 1), *p = o;
    for (size_t i = 0; i < n; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c < 0xDC00 && i + 1 < n && s[i + 1] >= 0xDC00 && s[i + 1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
        if (c < 0x80) *p++ = (char)c;
        else if (c < 0x800) { *p++ = 0xC0 | c >> 6; *p++ = 0x80 | (c & 63); }
        else if (c < 0x10000) { *p++ = 0xE0 | c >> 12; *p++ = 0x80 | (c >> 6 & 63); *p++ = 0x80 | (c & 63); }
        else { *p++ = 0xF0 | c >> 18; *p++ = 0x80 | (c >> 12 & 63); *p++ = 0x80 | (c >> 6 & 63); *p++ = 0x80 | (c & 63); }
    }
    *p = 0;
    if (outlen) *outlen = p - o;
    return o;
}
static char *u16to8(const WCHAR *s) { return s ? u16to8n(s, wlen(s), NULL) : NULL; }

/* Decodes one UTF-8 code point and advances *s. */
static uint32_t u8next(const unsigned char **s)
{
    const unsigned char *p = *s;
    uint32_t c = *p++;
    int more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
    if (more) c &= 0x3F >> more;
    while (more-- && (*p & 0xC0) == 0x80) c = c << 6 | (*p++ & 63);
    *s = p;
    return c;
}

/* UTF-8 (n bytes) -> new UTF-16 string; *outlen gets its unit count (embedded NULs kept). */
static WCHAR *u8to16n(const char *s, size_t n, size_t *outlen)
{
    WCHAR *o = malloc((n + 1) * sizeof(WCHAR)), *p = o;
    const unsigned char *q = (const unsigned char *)s, *e = q + n;
    while (q < e) {
        uint32_t c = u8next(&q);
        if (c >= 0x10000) { c -= 0x10000; *p++ = 0xD800 + (c >> 10); *p++ = 0xDC00 + (c & 0x3FF); }
        else *p++ = (WCHAR)c;
    }
    *p = 0;
    if (outlen) *outlen = p - o;
    return o;
}

/* Number of UTF-16 units that a UTF-8 text of n bytes becomes (what a managed string counts). */
static int u16units(const char *s, size_t n)
{
    int k = 0;
    const unsigned char *q = (const unsigned char *)s, *e = q + n;
    while (q < e) k += u8next(&q) >= 0x10000 ? 2 : 1;
    return k;
}

/* Copies UTF-8 text into a buffer of size bytes, cut at a character boundary, NUL-ended. */
static size_t copy_u8(char *dst, size_t size, const char *src, size_t n)
{
    if (size == 0) return 0;
    if (n > size - 1) { n = size - 1; while (n > 0 && ((unsigned char)src[n] & 0xC0) == 0x80) n--; }
    memcpy(dst, src, n);
    dst[n] = 0;
    return n;
}

/* Case-insensitive comparison of UTF-8 names, as Windows compares key, value and INI names. */
static int ci_cmp(const char *a, const char *b)
{
    const unsigned char *p = (const unsigned char *)a, *q = (const unsigned char *)b;
    while (*p && *q) {
        uint32_t x = towlower(u8next(&p)), y = towlower(u8next(&q));
        if (x != y) return x < y ? -1 : 1;
    }
    return *p ? 1 : *q ? -1 : 0;
}

static char *trim(char *s)
{
    while (*s == ' ' || *s == '\t') s++;
    char *e = s + strlen(s);
    while (e > s && (e[-1] == ' ' || e[-1] == '\t' || e[-1] == '\r')) *--e = 0;
    return s;
}

/* A Windows path from the program: a drive letter is dropped and backslashes become '/', so
   "C:\Apps\x" is /Apps/x (the program takes install folders only with a drive). */
static char *unix_path(const char *p)
{
    if (isalpha((unsigned char)p[0]) && p[1] == ':' && (p[2] == '\\' || p[2] == '/')) p += 2;
    char *s = strdup(p);
    for (char *c = s; *c; c++) if (*c == '\\') *c = '/';
    return s;
}

static int read_file(const char *path, char **data, size_t *len)
{
    FILE *f = fopen(path, "rb");
    if (!f) return -1;
    size_t cap = 4096, n = 0;
    char *b = malloc(cap);
    size_t r;
    while ((r = fread(b + n, 1, cap - n, f)) > 0) { n += r; if (n == cap) b = realloc(b, cap *= 2); }
    fclose(f);
    b[n] = 0;
    *data = b;
    *len = n;
    return 0;
}

static void mkdirs(const char *dir)
{
    char *s = strdup(dir);
    for (char *c = s + 1; *c; c++) if (*c == '/') { *c = 0; mkdir(s, 0755); *c = '/'; }
    mkdir(s, 0755);
    free(s);
}

/* A growable byte buffer. */
typedef struct { char *b; size_t n, cap; } buf_t;
static void put(buf_t *o, const void *d, size_t n)
{
    if (o->n + n + 1 > o->cap) { o->cap = (o->n + n + 1) * 2; o->b = realloc(o->b, o->cap); }
    memcpy(o->b + o->n, d, n);
    o->n += n;
    o->b[o->n] = 0;
}
static void puts_(buf_t *o, const char *s) { put(o, s, strlen(s)); }

/* ---------- handles (small integers, so IntPtr.ToInt32 on them works) ---------- */

#define HANDLE_BASE 0x1000
enum { H_FREE, H_KEY, H_FIND };
/* watched/seen: the key state that RegNotifyChangeKeyValue last saw on this handle. */
typedef struct { int kind; int root; char *path; void *find; int watched; uint64_t seen; } handle_t;
static handle_t *handles;
static int nhandles;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

static uintptr_t handle_new(int kind)
{
    int i = 0;
    while (i < nhandles && handles[i].kind != H_FREE) i++;
    if (i == nhandles) { handles = realloc(handles, ++nhandles * sizeof *handles); }
    memset(&handles[i], 0, sizeof *handles);
    handles[i].kind = kind;
    return HANDLE_BASE + i;
}
static handle_t *handle_get(uintptr_t h, int kind)
{
    uintptr_t i = h - HANDLE_BASE;
    if (h < HANDLE_BASE || i >= (uintptr_t)nhandles || handles[i].kind != kind) return NULL;
    return &handles[i];
}

/* ---------- registry store ---------- */

typedef struct { char *name; uint32_t type, size; unsigned char *data; } value_t;
typedef struct key { char *name; struct key **kids; int nkids; value_t *vals; int nvals; } key_t_;
typedef struct { const char *name; uint32_t hkey; key_t_ *top; char *file; struct stat st; int have_st; } root_t;

static root_t roots[] = {
    { "HKEY_CLASSES_ROOT", 0x80000000u }, { "HKEY_CURRENT_USER", 0x80000001u },
    { "HKEY_LOCAL_MACHINE", 0x80000002u }, { "HKEY_USERS", 0x80000003u },
};
#define NROOTS 4

static key_t_ *key_new(const char *name) { key_t_ *k = calloc(1, sizeof *k); k->name = strdup(name); return k; }
static void key_free(key_t_ *k)
{
    for (int i = 0; i < k->nkids; i++) key_free(k->kids[i]);
    for (int i = 0; i < k->nvals; i++) { free(k->vals[i].name); free(k->vals[i].data); }
    free(k->kids); free(k->vals); free(k->name); free(k);
}
static key_t_ *key_child(key_t_ *k, const char *name, int create)
{
    int i = 0, c = 1;
    while (i < k->nkids && (c = ci_cmp(k->kids[i]->name, name)) < 0) i++;
    if (i < k->nkids && c == 0) return k->kids[i];
    if (!create) return NULL;
    /* Subkeys stay sorted without regard to case, so enumeration order is stable. */
    k->kids = realloc(k->kids, (k->nkids + 1) * sizeof *k->kids);
    memmove(k->kids + i + 1, k->kids + i, (k->nkids - i) * sizeof *k->kids);
    k->nkids++;
    return k->kids[i] = key_new(name);
}
/* Walks a path of names split by '\' (empty parts are skipped). */
static key_t_ *key_walk(key_t_ *k, const char *path, int create)
{
    char *s = strdup(path), *save = NULL;
    for (char *part = strtok_r(s, "\\", &save); part && k; part = strtok_r(NULL, "\\", &save))
        k = key_child(k, part, create);
    free(s);
    return k;
}
static value_t *key_value(key_t_ *k, const char *name)
{
    for (int i = 0; i < k->nvals; i++) if (ci_cmp(k->vals[i].name, name) == 0) return &k->vals[i];
    return NULL;
}
static void key_set(key_t_ *k, const char *name, uint32_t type, const void *data, uint32_t size)
{
    value_t *v = key_value(k, name);
    if (!v) {
        k->vals = realloc(k->vals, (k->nvals + 1) * sizeof *k->vals);
        v = &k->vals[k->nvals++];
        v->name = strdup(name);
    } else free(v->data);
    v->type = type;
    v->size = size;
    v->data = malloc(size ? size : 1);
    memcpy(v->data, data, size);
}

static char *store_dir(void)
{
    const char *d = getenv("ALTERIX_REGISTRY_DIR");
    char *s;
    if (d && *d) return strdup(d);
    const char *home = getenv("HOME");
    if (asprintf(&s, "%s/.alterix/registry", home ? home : "/tmp") < 0) return NULL;
    return s;
}

/* Parses a quoted text at *p ("..." where \\ and \" stand for \ and "; any other \ is kept). */
static char *parse_quoted(char **p, size_t *len)
{
    char *s = *p, *o, *q;
    if (*s != '"') return NULL;
    o = q = malloc(strlen(s) + 1);
    for (s++; *s && *s != '"'; s++) {
        if (*s == '\\' && (s[1] == '\\' || s[1] == '"')) s++;
        *q++ = *s;
    }
    if (*s != '"') { free(o); return NULL; }
    *p = s + 1;
    *len = q - o;
    *q = 0;
    return o;
}

/* UTF-8 text (n bytes) appended as UTF-16LE with its NUL to a byte buffer. */
static void put_u16(buf_t *o, const char *s, size_t n)
{
    size_t units;
    WCHAR *w = u8to16n(s, n, &units);
    put(o, w, (units + 1) * sizeof(WCHAR));
    free(w);
}

static int hexval(int c) { return c >= '0' && c <= '9' ? c - '0' : c >= 'a' && c <= 'f' ? c - 'a' + 10 : c >= 'A' && c <= 'F' ? c - 'A' + 10 : -1; }

/*
 * The store file of one root, one line each:
 *   [Software\Vendor\App]         a key, its path under the root ("[]" is the root itself)
 *   "Name"="text"                 REG_SZ          (@ stands for the unnamed default value)
 *   "Name"=expand:"%HOME%\bin"    REG_EXPAND_SZ
 *   "Name"=multi:"one","two"      REG_MULTI_SZ
 *   "Name"=dword:0000002a         REG_DWORD, hex
 *   "Name"=qword:000000000000002a REG_QWORD, hex
 *   "Name"=hex:01,ff,00           REG_BINARY
 *   "Name"=hex(n):..              any other type n (hex), raw bytes
 * In quoted texts \\ and \" stand for \ and "; any other \ stays as it is. Texts with control
 * characters are written in the hex(n) form. Lines starting with ; or # are comments.
 */
static key_t_ *store_parse(char *text)
{
    key_t_ *top = key_new(""), *cur = NULL;
    char *save = NULL;
    for (char *line = strtok_r(text, "\n", &save); line; line = strtok_r(NULL, "\n", &save)) {
        char *l = trim(line), *p, *name;
        size_t nlen;
        if (!strncmp(l, "\xEF\xBB\xBF", 3)) l += 3;
        if (*l == '[') {
            char *e = strrchr(l, ']');
            if (!e) { cur = NULL; continue; }
            *e = 0;
            cur = key_walk(top, l + 1, 1);
            continue;
        }
        if (!cur || (*l != '"' && *l != '@')) continue;
        p = l;
        if (*p == '@') { name = strdup(""); p++; }
        else if (!(name = parse_quoted(&p, &nlen))) continue;
        while (*p == ' ') p++;
        if (*p++ != '=') { free(name); continue; }
        while (*p == ' ') p++;
        buf_t d = { 0 };
        uint32_t type;
        char *t;
        size_t tl;
        int ok = 1;
        if (*p == '"' || !strncmp(p, "expand:", 7)) {
            type = *p == '"' ? REG_SZ : REG_EXPAND_SZ;
            if (type == REG_EXPAND_SZ) p += 7;
            if ((t = parse_quoted(&p, &tl))) { put_u16(&d, t, tl); free(t); } else ok = 0;
        } else if (!strncmp(p, "multi:", 6)) {
            type = REG_MULTI_SZ;
            p += 6;
            while (ok && *p == '"') {
                if ((t = parse_quoted(&p, &tl))) { put_u16(&d, t, tl); free(t); } else ok = 0;
                while (*p == ',' || *p == ' ') p++;
            }
            put(&d, "\0", 2);
        } else if (!strncmp(p, "dword:", 6) || !strncmp(p, "qword:", 6)) {
            type = *p == 'd' ? REG_DWORD : REG_QWORD;
            unsigned long long v = strtoull(p + 6, NULL, 16);
            if (type == REG_DWORD) { uint32_t v32 = (uint32_t)v; put(&d, &v32, 4); }
            else { uint64_t v64 = v; put(&d, &v64, 8); }
        } else if (!strncmp(p, "hex", 3)) {
            p += 3;
            type = REG_BINARY;
            if (*p == '(') { type = strtoul(p + 1, &p, 16); if (*p == ')') p++; }
            if (*p++ != ':') ok = 0;
            while (ok && *p) {
                int h = hexval(p[0]), g = h < 0 ? -1 : hexval(p[1]);
                if (h < 0 || g < 0) break;
                unsigned char b = h * 16 + g;
                put(&d, &b, 1);
                p += 2;
                while (*p == ',' || *p == ' ' || *p == '\\') p++;
            }
        } else ok = 0;
        if (ok) key_set(cur, name, type, d.b ? d.b : "", d.n);
        free(d.b);
        free(name);
    }
    return top;
}

static void put_quoted(buf_t *o, const char *s, size_t n)
{
    puts_(o, "\"");
    for (size_t i = 0; i < n; i++) {
        char c = s[i];
        /* A \ needs doubling only before \, " or the closing quote. */
        if (c == '"' || (c == '\\' && (i + 1 == n || s[i + 1] == '\\' || s[i + 1] == '"'))) puts_(o, "\\");
        put(o, &c, 1);
    }
    puts_(o, "\"");
}

/* True if data is UTF-16 text(s), without control characters, in the shape the text forms hold. */
static int is_text(const value_t *v)
{
    const WCHAR *w = (const WCHAR *)v->data;
    size_t n = v->size / 2;
    if (v->size % 2 || n == 0 || w[n - 1]) return 0;
    for (size_t i = 0; i < n; i++) if (w[i] && w[i] < 0x20) return 0;
    if (v->type != REG_MULTI_SZ) { for (size_t i = 0; i + 1 < n; i++) if (!w[i]) return 0; return 1; }
    if (n == 1) return 1;
    if (n < 2 || w[n - 2]) return 0;
    for (size_t i = 1; i + 1 < n; i++) if (!w[i] && !w[i - 1]) return 0;
    return w[0] != 0;
}

static void store_write_key(buf_t *o, key_t_ *k, const char *path)
{
    if (k->nvals || (!k->nkids && *path)) {
        puts_(o, "[");
        puts_(o, path);
        puts_(o, "]\n");
        for (int i = 0; i < k->nvals; i++) {
            value_t *v = &k->vals[i];
            char tmp[40];
            if (*v->name) put_quoted(o, v->name, strlen(v->name)); else puts_(o, "@");
            puts_(o, "=");
            if ((v->type == REG_SZ || v->type == REG_EXPAND_SZ) && is_text(v)) {
                if (v->type == REG_EXPAND_SZ) puts_(o, "expand:");
                char *s = u16to8((const WCHAR *)v->data);
                put_quoted(o, s, strlen(s));
                free(s);
            } else if (v->type == REG_MULTI_SZ && is_text(v)) {
                puts_(o, "multi:");
                for (const WCHAR *w = (const WCHAR *)v->data; *w; w += wlen(w) + 1) {
                    char *s = u16to8(w);
                    if (w != (const WCHAR *)v->data) puts_(o, ",");
                    put_quoted(o, s, strlen(s));
                    free(s);
                }
            } else if (v->type == REG_DWORD && v->size == 4) {
                uint32_t x; memcpy(&x, v->data, 4);
                snprintf(tmp, sizeof tmp, "dword:%08x", x); puts_(o, tmp);
            } else if (v->type == REG_QWORD && v->size == 8) {
                uint64_t x; memcpy(&x, v->data, 8);
                snprintf(tmp, sizeof tmp, "qword:%016llx", (unsigned long long)x); puts_(o, tmp);
            } else {
                if (v->type == REG_BINARY) puts_(o, "hex:");
                else { snprintf(tmp, sizeof tmp, "hex(%x):", v->type); puts_(o, tmp); }
                for (uint32_t j = 0; j < v->size; j++) { snprintf(tmp, sizeof tmp, j ? ",%02x" : "%02x", v->data[j]); puts_(o, tmp); }
            }
            puts_(o, "\n");
        }
        puts_(o, "\n");
    }
    for (int i = 0; i < k->nkids; i++) {
        char *sub;
        if (asprintf(&sub, "%s%s%s", path, *path ? "\\" : "", k->kids[i]->name) < 0) continue;
        store_write_key(o, k->kids[i], sub);
        free(sub);
    }
}

/* Loads a root, again whenever its file changed on disk (by hand or by another process). */
static key_t_ *store_load(root_t *r)
{
    char *dir = store_dir(), *file;
    struct stat st;
    if (asprintf(&file, "%s/%s.txt", dir, r->name) < 0) file = NULL;
    free(dir);
    int have = file && stat(file, &st) == 0;
    if (r->top && r->file && file && !strcmp(r->file, file) && have == r->have_st &&
        (!have || (st.st_mtim.tv_sec == r->st.st_mtim.tv_sec && st.st_mtim.tv_nsec == r->st.st_mtim.tv_nsec &&
                   st.st_size == r->st.st_size && st.st_ino == r->st.st_ino))) {
        free(file);
        return r->top;
    }
    if (r->top) key_free(r->top);
    free(r->file);
    r->file = file;
    r->have_st = have;
    if (have) r->st = st;
    char *text;
    size_t len;
    if (have && read_file(file, &text, &len) == 0) { r->top = store_parse(text); free(text); }
    else r->top = key_new("");
    return r->top;
}

static int store_save(root_t *r)
{
    buf_t o = { 0 };
    char *tmp, *dir = store_dir();
    puts_(&o, "; Registry stand-in store: ");
    puts_(&o, r->name);
    puts_(&o, "\n\n");
    store_write_key(&o, r->top, "");
    mkdirs(dir);
    free(dir);
    if (asprintf(&tmp, "%s.%d.tmp", r->file, (int)getpid()) < 0) { free(o.b); return ERROR_ACCESS_DENIED; }
    FILE *f = fopen(tmp, "wb");
    int ok = f && fwrite(o.b, 1, o.n, f) == o.n;
    if (f && fclose(f)) ok = 0;
    ok = ok && rename(tmp, r->file) == 0;
    if (!ok) unlink(tmp);
    free(tmp);
    free(o.b);
    r->have_st = ok && stat(r->file, &r->st) == 0;
    return ok ? ERROR_SUCCESS : ERROR_ACCESS_DENIED;
}

/*
 * HKEY_USERS\<the current user's SID> is the HKEY_CURRENT_USER store, as on Windows, for every call
 * below. The program learns the SIDs by listing HKEY_USERS (Mono's WindowsIdentity has no User),
 * so the root lists this SID among its own keys: "S-1-22-1-<uid>", the SID Samba gives a Unix
 * user. A key of that name in HKEY_USERS.txt is hidden by it.
 */
static const char *user_sid(void)
{
    static char sid[32];
    if (!*sid) snprintf(sid, sizeof sid, "S-1-22-1-%u", (unsigned)getuid());
    return sid;
}
static root_t *map_user(root_t *r, char **path)
{
    const char *p = *path, *sid = user_sid();
    size_t n = strlen(sid);
    while (*p == '\\') p++;
    if (r != &roots[3] || strncasecmp(p, sid, n) || (p[n] && p[n] != '\\')) return r;
    char *rest = strdup(p + n);
    free(*path);
    *path = rest;
    return &roots[1];
}
/* The name of subkey i of k in root r (NULL past the last). */
static const char *kid_name(root_t *r, key_t_ *k, uint32_t i)
{
    const char *sid = user_sid();
    uint32_t at = 0, n = k->nkids;
    if (r == &roots[3] && k == r->top && !key_child(k, sid, 0)) {
        while (at < n && ci_cmp(k->kids[at]->name, sid) < 0) at++;
        if (i == at) return sid;
        if (i > at) i--;
    }
    return i < n ? k->kids[i]->name : NULL;
}

/* Resolves a handle (a predefined root or an opened key) to its root and path. */
static root_t *resolve(uintptr_t h, const char **path)
{
    uint32_t v = (uint32_t)h;
    for (int i = 0; i < NROOTS; i++) if (roots[i].hkey == v) { *path = ""; return &roots[i]; }
    handle_t *hd = handle_get(h, H_KEY);
    if (!hd) return NULL;
    *path = hd->path;
    return &roots[hd->root];
}

static char *join_path(const char *a, const char *b)
{
    char *s;
    if (asprintf(&s, "%s%s%s", a, *a && b && *b ? "\\" : "", b ? b : "") < 0) return NULL;
    return s;
}

/* Finds the key of a handle; *err gets ERROR_INVALID_HANDLE or ERROR_KEY_DELETED when absent. */
static key_t_ *handle_key(uintptr_t h, root_t **rp, long *err)
{
    const char *path;
    root_t *r = resolve(h, &path);
    if (!r) { *err = ERROR_INVALID_HANDLE; return NULL; }
    key_t_ *k = key_walk(store_load(r), path, 0);
    if (!k) *err = ERROR_KEY_DELETED;
    if (rp) *rp = r;
    return k;
}

static long open_key(uintptr_t hKey, const char *sub, uintptr_t *phk, int create, uint32_t *disp)
{
    const char *base;
    root_t *r = resolve(hKey, &base);
    if (phk) *phk = 0;
    if (!r) return ERROR_INVALID_HANDLE;
    if (!phk) return ERROR_INVALID_PARAMETER;
    key_t_ *top = store_load(r);
    char *path = join_path(base, sub);
    long rc = ERROR_SUCCESS;
    if (!key_walk(top, base, 0)) rc = ERROR_KEY_DELETED;
    else if (r = map_user(r, &path), !key_walk(top = store_load(r), path, 0)) {
        if (!create) rc = ERROR_FILE_NOT_FOUND;
        else { key_walk(top, path, 1); rc = store_save(r); if (disp) *disp = 1; }
    } else if (disp) *disp = 2;
    if (rc) { free(path); return rc; }
    uintptr_t h = handle_new(H_KEY);
    handle_t *hd = handle_get(h, H_KEY);
    hd->root = r - roots;
    hd->path = path;
    *phk = h;
    return ERROR_SUCCESS;
}

API long RegOpenKeyExW(uintptr_t hKey, const WCHAR *lpSubKey, uint32_t ulOptions, uint32_t samDesired, uintptr_t *phkResult)
{
    char *sub = u16to8(lpSubKey);
    pthread_mutex_lock(&lock);
    long rc = open_key(hKey, sub, phkResult, 0, NULL);
    pthread_mutex_unlock(&lock);
    free(sub);
    return rc;
}

API long RegCreateKeyExW(uintptr_t hKey, const WCHAR *lpSubKey, uint32_t Reserved, const WCHAR *lpClass, uint32_t dwOptions,
                         uint32_t samDesired, void *lpSecurityAttributes, uintptr_t *phkResult, uint32_t *lpdwDisposition)
{
    char *sub = u16to8(lpSubKey);
    pthread_mutex_lock(&lock);
    long rc = sub ? open_key(hKey, sub, phkResult, 1, lpdwDisposition) : ERROR_INVALID_PARAMETER;
    pthread_mutex_unlock(&lock);
    free(sub);
    return rc;
}

API long RegCloseKey(uintptr_t hKey)
{
    const char *path;
    pthread_mutex_lock(&lock);
    handle_t *hd = handle_get(hKey, H_KEY);
    long rc = hd ? ERROR_SUCCESS : resolve(hKey, &path) ? ERROR_SUCCESS : ERROR_INVALID_HANDLE;
    if (hd) { free(hd->path); hd->kind = H_FREE; }
    pthread_mutex_unlock(&lock);
    return rc;
}

API long RegQueryValueExW(uintptr_t hKey, const WCHAR *lpValueName, int32_t lpReserved, uint32_t *lpType, void *lpData, uint32_t *lpcbData)
{
    char *name = lpValueName ? u16to8(lpValueName) : strdup("");
    long rc = ERROR_SUCCESS;
    pthread_mutex_lock(&lock);
    key_t_ *k = handle_key(hKey, NULL, &rc);
    value_t *v = k ? key_value(k, name) : NULL;
    if (k && !v) rc = ERROR_FILE_NOT_FOUND;
    else if (v && lpData && !lpcbData) rc = ERROR_INVALID_PARAMETER;
    else if (v) {
        if (lpType) *lpType = v->type;
        if (lpData && *lpcbData < v->size) rc = ERROR_MORE_DATA;
        else if (lpData) memcpy(lpData, v->data, v->size);
        if (lpcbData) *lpcbData = v->size;
    }
    pthread_mutex_unlock(&lock);
    free(name);
    return rc;
}

/*
 * Strings arrive as Mono's NUL-ended UTF-16 copy. Mono's Marshal.SystemDefaultCharSize is 1, so
 * a byte count worked out from it is half the real one; the stored text therefore runs to its
 * terminator (REG_MULTI_SZ: to the double NUL, looked for within twice cbData), not to cbData.
 */
static long set_value(uintptr_t hKey, const WCHAR *lpValueName, uint32_t dwType, const void *lpData, uint32_t cbData)
{
    char *name = lpValueName ? u16to8(lpValueName) : strdup("");
    const WCHAR *w = lpData;
    if (lpData && (dwType == REG_SZ || dwType == REG_EXPAND_SZ)) cbData = (wlen(w) + 1) * 2;
    else if (lpData && dwType == REG_MULTI_SZ) {
        for (uint32_t i = 1; i < cbData; i++) if (!w[i] && !w[i - 1]) { cbData = (i + 1) * 2; break; }
    }
    long rc = ERROR_SUCCESS;
    root_t *r;
    pthread_mutex_lock(&lock);
    key_t_ *k = handle_key(hKey, &r, &rc);
    if (k && !lpData && cbData) rc = ERROR_INVALID_PARAMETER;
    else if (k) { key_set(k, name, dwType, lpData ? lpData : "", cbData); rc = store_save(r); }
    pthread_mutex_unlock(&lock);
    free(name);
    return rc;
}

API long RegSetValueExW(uintptr_t hKey, const WCHAR *lpValueName, int32_t Reserved, uint32_t dwType, const void *lpData, uint32_t cbData)
{
    return set_value(hKey, lpValueName, dwType, lpData, cbData);
}

/* SmartyRegistry also declares the undecorated name, with CharSet.Unicode. */
API long RegSetValueEx(uintptr_t hKey, const WCHAR *lpValueName, int32_t Reserved, uint32_t dwType, const void *lpData, uint32_t cbData)
{
    return set_value(hKey, lpValueName, dwType, lpData, cbData);
}

/* Copies a UTF-8 name into a UTF-16 buffer of cch units; ERROR_MORE_DATA if it does not fit. */
static long put_name(const char *s, WCHAR *buf, uint32_t cch, uint32_t *outcch)
{
    size_t n;
    WCHAR *w = u8to16n(s, strlen(s), &n);
    long rc = ERROR_SUCCESS;
    if (!buf || n + 1 > cch) rc = ERROR_MORE_DATA;
    else { memcpy(buf, w, (n + 1) * 2); if (outcch) *outcch = n; }
    free(w);
    return rc;
}

API long RegEnumKeyW(uintptr_t hKey, uint32_t dwIndex, WCHAR *lpName, uint32_t cchName)
{
    long rc = ERROR_SUCCESS;
    root_t *r;
    pthread_mutex_lock(&lock);
    key_t_ *k = handle_key(hKey, &r, &rc);
    const char *name = k ? kid_name(r, k, dwIndex) : NULL;
    if (k) rc = !name ? ERROR_NO_MORE_ITEMS : put_name(name, lpName, cchName, NULL);
    pthread_mutex_unlock(&lock);
    return rc;
}

/* The program passes lpReserved, lpType, lpData and lpcbData as zeros (no outputs). */
API long RegEnumValueW(uintptr_t hKey, uint32_t dwIndex, WCHAR *lpValueName, uint32_t *lpcchValueName,
                       int32_t lpReserved, int32_t lpType, int32_t lpData, int32_t lpcbData)
{
    long rc = ERROR_SUCCESS;
    pthread_mutex_lock(&lock);
    key_t_ *k = handle_key(hKey, NULL, &rc);
    if (k && !lpcchValueName) rc = ERROR_INVALID_PARAMETER;
    else if (k) rc = dwIndex >= (uint32_t)k->nvals ? ERROR_NO_MORE_ITEMS
                   : put_name(k->vals[dwIndex].name, lpValueName, *lpcchValueName, lpcchValueName);
    pthread_mutex_unlock(&lock);
    return rc;
}

/* Deletes a key that has no subkeys (as Windows does: ERROR_ACCESS_DENIED otherwise). */
API long RegDeleteKeyW(uintptr_t hKey, const WCHAR *lpSubKey)
{
    char *sub = u16to8(lpSubKey);
    const char *base;
    long rc;
    pthread_mutex_lock(&lock);
    root_t *r = resolve(hKey, &base);
    if (!r) rc = ERROR_INVALID_HANDLE;
    else if (!sub) rc = ERROR_INVALID_PARAMETER;
    else {
        char *path = join_path(base, sub), *last;
        for (size_t n = strlen(path); n && path[n - 1] == '\\'; ) path[--n] = 0;
        r = map_user(r, &path);
        last = strrchr(path, '\\');
        key_t_ *top = store_load(r), *parent = last ? (*last = 0, key_walk(top, path, 0)) : top;
        key_t_ *k = parent ? key_child(parent, last ? last + 1 : path, 0) : NULL;
        if (!*(last ? last + 1 : path)) rc = ERROR_ACCESS_DENIED;
        else if (!k) rc = ERROR_FILE_NOT_FOUND;
        else if (k->nkids) rc = ERROR_ACCESS_DENIED;
        else {
            int i = 0;
            while (parent->kids[i] != k) i++;
            memmove(parent->kids + i, parent->kids + i + 1, (parent->nkids - i - 1) * sizeof *parent->kids);
            parent->nkids--;
            key_free(k);
            rc = store_save(r);
        }
        free(path);
    }
    pthread_mutex_unlock(&lock);
    free(sub);
    return rc;
}

/* There is one registry view here, so the view bit of samDesired (KEY_WOW64_64KEY) changes nothing. */
API long RegDeleteKeyExW(uintptr_t hKey, const WCHAR *lpSubKey, uint32_t samDesired, uint32_t Reserved)
{
    return RegDeleteKeyW(hKey, lpSubKey);
}

API long RegDeleteValueW(uintptr_t hKey, const WCHAR *lpValueName)
{
    char *name = lpValueName ? u16to8(lpValueName) : strdup("");
    long rc = ERROR_SUCCESS;
    root_t *r;
    pthread_mutex_lock(&lock);
    key_t_ *k = handle_key(hKey, &r, &rc);
    value_t *v = k ? key_value(k, name) : NULL;
    if (k && !v) rc = ERROR_FILE_NOT_FOUND;
    else if (v) {
        int i = v - k->vals;
        free(v->name); free(v->data);
        memmove(k->vals + i, k->vals + i + 1, (k->nvals - i - 1) * sizeof *k->vals);
        k->nvals--;
        rc = store_save(r);
    }
    pthread_mutex_unlock(&lock);
    free(name);
    return rc;
}

/* FNV-1a over a key's direct subkey names and its values: what the program's watch looks at. */
static uint64_t key_signature(key_t_ *k)
{
    uint64_t h = 1469598103934665603ull;
#define MIX(p, n) for (size_t j_ = 0; j_ < (size_t)(n); j_++) h = (h ^ ((const unsigned char *)(p))[j_]) * 1099511628211ull
    for (int i = 0; i < k->nkids; i++) MIX(k->kids[i]->name, strlen(k->kids[i]->name) + 1);
    for (int i = 0; i < k->nvals; i++) {
        MIX(k->vals[i].name, strlen(k->vals[i].name) + 1);
        MIX(&k->vals[i].type, 4);
        MIX(k->vals[i].data, k->vals[i].size);
    }
#undef MIX
    return h;
}

/*
 * The program calls this synchronously (no event) in a loop that looks at its stop request after
 * each return and acts only on ERROR_SUCCESS. On Windows the wait has no end but a change, and a
 * change made between two calls on one handle is reported by the next call at once. Here the
 * first call on a handle takes the key as it is; each call returns ERROR_SUCCESS as soon as the
 * key's subkeys or values differ from the state last seen on that handle (looking at the store
 * once a second), ERROR_KEY_DELETED when the key is gone, ERROR_INVALID_HANDLE when the handle is
 * closed and, unlike Windows, ERROR_TIMEOUT ("the timeout period expired") when nothing changed
 * within a second. So no change is lost, and a stopped watcher's loop ends within a second: a
 * wait without end keeps the process alive, since Mono at shutdown aborts a thread in native code
 * only when the call returns, and waits for it (its signals cut sleep(1) short, but sleep then
 * reports 0 whole seconds left).
 */
API long RegNotifyChangeKeyValue(uintptr_t hKey, int32_t bWatchSubtree, uint32_t dwNotifyFilter, uintptr_t hEvent, int32_t fAsynchronous)
{
    long rc = ERROR_SUCCESS;
    uint64_t seen_here = 0;
    int watched_here = 0;
    if (fAsynchronous || hEvent) return ERROR_CALL_NOT_IMPLEMENTED;
    for (int tick = 0; ; tick++) {
        pthread_mutex_lock(&lock);
        key_t_ *k = handle_key(hKey, NULL, &rc);
        handle_t *hd = handle_get(hKey, H_KEY);
        /* A predefined root has no handle of its own: it compares within this call only. */
        uint64_t *seen = hd ? &hd->seen : &seen_here;
        int *watched = hd ? &hd->watched : &watched_here;
        int changed = 0;
        if (k) {
            uint64_t sig = key_signature(k);
            changed = *watched && sig != *seen;
            *seen = sig;
            *watched = 1;
        }
        pthread_mutex_unlock(&lock);
        if (!k || changed) return rc;
        if (tick == 1) return ERROR_TIMEOUT;
        sleep(1);
    }
}

/* The service handle never comes from this library: FALSE, last error ERROR_INVALID_HANDLE. */
API int32_t QueryServiceStatusEx(void *hService, int32_t InfoLevel, void *lpBuffer, uint32_t cbBufSize, uint32_t *pcbBytesNeeded)
{
    errno = ERROR_INVALID_HANDLE;
    return 0;
}

/* ---------- kernel32 ---------- */

static uint32_t error_mode;

/* Declare Ansi: returns the previous mode, as Windows does; nothing else to change here. */
API uint32_t SetErrorMode(uint32_t uMode)
{
    return __atomic_exchange_n(&error_mode, uMode, __ATOMIC_SEQ_CST);
}

/* A process handle of this program has no meaning here: 0 is the documented failure value. */
API uint32_t GetProcessId(int32_t Process)
{
    errno = ERROR_INVALID_HANDLE;
    return 0;
}

/* -- INI files (Declare Auto, so every string is UTF-8). -- */

typedef struct { char **l; int n; int enc; } ini_t; /* enc: 0 UTF-8, 1 UTF-8 with BOM, 2 UTF-16LE with BOM */
static pthread_mutex_t ini_lock = PTHREAD_MUTEX_INITIALIZER; /* one INI call at a time, as on Windows */

static void ini_load(ini_t *ini, const char *file)
{
    char *data = NULL, *text;
    size_t len = 0;
    memset(ini, 0, sizeof *ini);
    if (read_file(file, &data, &len) != 0) return;
    if (len >= 2 && (unsigned char)data[0] == 0xFF && (unsigned char)data[1] == 0xFE) {
        ini->enc = 2;
        text = u16to8n((const WCHAR *)(data + 2), (len - 2) / 2, NULL);
    } else {
        ini->enc = len >= 3 && !memcmp(data, "\xEF\xBB\xBF", 3);
        text = strdup(data + (ini->enc ? 3 : 0));
    }
    free(data);
    char *p = text;
    while (*p) {
        char *e = strchr(p, '\n');
        if (e) *e = 0;
        ini->l = realloc(ini->l, (ini->n + 1) * sizeof *ini->l);
        size_t k = strlen(p);
        if (k && p[k - 1] == '\r') p[k - 1] = 0;
        ini->l[ini->n++] = strdup(p);
        if (!e) break;
        p = e + 1;
    }
    free(text);
}

static int ini_save(ini_t *ini, const char *file)
{
    buf_t o = { 0 };
    for (int i = 0; i < ini->n; i++) { puts_(&o, ini->l[i]); puts_(&o, "\r\n"); }
    FILE *f = fopen(file, "wb");
    if (!f) { free(o.b); return 0; }
    int ok = 1;
    if (ini->enc == 2) {
        size_t n;
        WCHAR *w = u8to16n(o.b ? o.b : "", o.n, &n);
        ok = fwrite("\xFF\xFE", 1, 2, f) == 2 && fwrite(w, 2, n, f) == n;
        free(w);
    } else {
        if (ini->enc == 1) ok = fwrite("\xEF\xBB\xBF", 1, 3, f) == 3;
        ok = ok && fwrite(o.b ? o.b : "", 1, o.n, f) == o.n;
    }
    ok = fclose(f) == 0 && ok;
    free(o.b);
    return ok;
}

static void ini_free(ini_t *ini) { for (int i = 0; i < ini->n; i++) free(ini->l[i]); free(ini->l); }

/* Index of the line "[section]", or -1. */
static int ini_section(ini_t *ini, const char *section)
{
    for (int i = 0; i < ini->n; i++) {
        char *s = strdup(ini->l[i]), *t = trim(s), *e;
        int hit = *t == '[' && (e = strchr(t, ']')) && (*e = 0, ci_cmp(trim(t + 1), section) == 0);
        free(s);
        if (hit) return i;
    }
    return -1;
}
/* The line after the last line of the section that starts at s. */
static int ini_section_end(ini_t *ini, int s)
{
    int i = s + 1;
    while (i < ini->n) { char *t = ini->l[i]; while (*t == ' ' || *t == '\t') t++; if (*t == '[') break; i++; }
    return i;
}
/* Index of the key's line in the section at s, or -1; *value gets its trimmed value. */
static int ini_key(ini_t *ini, int s, const char *key, char **value)
{
    for (int i = s + 1, e = ini_section_end(ini, s); i < e; i++) {
        char *l = strdup(ini->l[i]), *eq = strchr(l, '=');
        if (eq && *trim(l) != ';') {
            *eq = 0;
            if (ci_cmp(trim(l), key) == 0) {
                if (value) *value = strdup(trim(eq + 1));
                free(l);
                return i;
            }
        }
        free(l);
    }
    return -1;
}
static void ini_remove(ini_t *ini, int from, int to)
{
    for (int i = from; i < to; i++) free(ini->l[i]);
    memmove(ini->l + from, ini->l + to, (ini->n - to) * sizeof *ini->l);
    ini->n -= to - from;
}
static void ini_insert(ini_t *ini, int at, char *line)
{
    ini->l = realloc(ini->l, (ini->n + 1) * sizeof *ini->l);
    memmove(ini->l + at + 1, ini->l + at, (ini->n - at) * sizeof *ini->l);
    ini->l[at] = line;
    ini->n++;
}

/* Returns the number of characters copied (as the managed string counts them), NUL not counted. */
API int32_t GetPrivateProfileStringW(const char *lpAppName, const char *lpKeyName, const char *lpDefault,
                                     char *lpReturnedString, int32_t nSize, const char *lpFileName)
{
    ini_t ini;
    char *value = NULL, *file = lpFileName ? unix_path(lpFileName) : NULL;
    if (!lpReturnedString || nSize <= 0) { free(file); return 0; }
    if (file && lpAppName && lpKeyName) {
        pthread_mutex_lock(&ini_lock);
        ini_load(&ini, file);
        int s = ini_section(&ini, lpAppName);
        if (s >= 0) ini_key(&ini, s, lpKeyName, &value);
        ini_free(&ini);
        pthread_mutex_unlock(&ini_lock);
    }
    if (value) {
        size_t n = strlen(value);
        if (n >= 2 && (value[0] == '"' || value[0] == '\'') && value[n - 1] == value[0]) { value[n - 1] = 0; memmove(value, value + 1, n - 1); }
    } else {
        value = strdup(lpDefault ? lpDefault : "");
        trim(value);
    }
    size_t n = copy_u8(lpReturnedString, nSize, value, strlen(value));
    free(value);
    free(file);
    return u16units(lpReturnedString, n);
}

/* A NULL key deletes the section, a NULL value deletes the key. Nonzero on success. */
API int32_t WritePrivateProfileStringW(const char *lpAppName, const char *lpKeyName, const char *lpString, const char *lpFileName)
{
    ini_t ini;
    if (!lpAppName || !lpFileName) return 0;
    char *file = unix_path(lpFileName);
    pthread_mutex_lock(&ini_lock);
    ini_load(&ini, file);
    int s = ini_section(&ini, lpAppName), k = -1, ok = 1;
    if (!lpKeyName) { if (s >= 0) ini_remove(&ini, s, ini_section_end(&ini, s)); }
    else if (s >= 0 && (k = ini_key(&ini, s, lpKeyName, NULL)) >= 0 && !lpString) ini_remove(&ini, k, k + 1);
    else if (lpString) {
        char *line;
        if (asprintf(&line, "%s=%s", lpKeyName, lpString) < 0) ok = 0;
        else if (k >= 0) { free(ini.l[k]); ini.l[k] = line; }
        else {
            if (s < 0) {
                char *head;
                if (asprintf(&head, "[%s]", lpAppName) >= 0) ini_insert(&ini, ini.n, head);
                s = ini.n - 1;
            }
            int at = ini_section_end(&ini, s);
            while (at > s + 1 && !*trim(ini.l[at - 1])) at--;
            ini_insert(&ini, at, line);
        }
    }
    ok = ok && ini_save(&ini, file);
    ini_free(&ini);
    pthread_mutex_unlock(&ini_lock);
    free(file);
    return ok;
}

/* "key=value\0...\0\0" of a section; returns the characters copied, the last NUL not counted. */
API int16_t GetPrivateProfileSectionW(const char *lpAppName, char *lpReturnedString, int32_t nSize, const char *lpFileName)
{
    ini_t ini;
    buf_t o = { 0 };
    if (!lpReturnedString || nSize < 2 || !lpAppName || !lpFileName) return 0;
    char *file = unix_path(lpFileName);
    pthread_mutex_lock(&ini_lock);
    ini_load(&ini, file);
    int s = ini_section(&ini, lpAppName);
    for (int i = s + 1, e = s >= 0 ? ini_section_end(&ini, s) : 0; s >= 0 && i < e; i++) {
        char *l = strdup(ini.l[i]), *t = trim(l);
        if (*t && *t != ';') put(&o, t, strlen(t) + 1);
        free(l);
    }
    ini_free(&ini);
    pthread_mutex_unlock(&ini_lock);
    free(file);
    size_t n = o.n;
    if (n + 1 > (size_t)nSize) { n = nSize - 2; while (n > 0 && ((unsigned char)o.b[n] & 0xC0) == 0x80) n--; }
    if (n) memcpy(lpReturnedString, o.b, n);
    lpReturnedString[n] = 0;
    if (n + 1 < (size_t)nSize) lpReturnedString[n + 1] = 0;
    free(o.b);
    return (int16_t)u16units(lpReturnedString, n);
}

/* Replaces a section with "key=value\0...\0\0"; a NULL string deletes the section. */
API int32_t WritePrivateProfileSectionW(const char *lpAppName, const char *lpString, const char *lpFileName)
{
    ini_t ini;
    if (!lpAppName || !lpFileName) return 0;
    char *file = unix_path(lpFileName);
    pthread_mutex_lock(&ini_lock);
    ini_load(&ini, file);
    int s = ini_section(&ini, lpAppName);
    if (s >= 0) ini_remove(&ini, s + (lpString != NULL), ini_section_end(&ini, s));
    if (lpString) {
        char *head;
        if (s < 0 && asprintf(&head, "[%s]", lpAppName) >= 0) { ini_insert(&ini, ini.n, head); s = ini.n - 1; }
        int at = s + 1;
        for (const char *p = lpString; *p; p += strlen(p) + 1) ini_insert(&ini, at++, strdup(p));
    }
    int ok = ini_save(&ini, file);
    ini_free(&ini);
    pthread_mutex_unlock(&ini_lock);
    free(file);
    return ok;
}

/* -- File search (CharSet.Auto: UTF-8 names in a 320-byte WIN32_FIND_DATA). -- */

typedef struct {
    uint32_t dwFileAttributes;
    uint32_t ftCreationTime[2], ftLastAccessTime[2], ftLastWriteTime[2];
    uint32_t nFileSizeHigh, nFileSizeLow, dwReserved0, dwReserved1;
    char cFileName[260];
    char cAlternateFileName[14];
} FIND_DATA;
typedef struct { char *dir; char **names; int n, next; } find_t;

/* "*" and "?" without regard to case; "*.*" matches every name, as on Windows. */
static int wild(const char *p, const char *s)
{
    if (!strcmp(p, "*.*")) return 1;
    for (; *p; p++, s++) {
        if (*p == '*') { for (;; s++) { if (wild(p + 1, s)) return 1; if (!*s) return 0; } }
        if (!*s || (*p != '?' && tolower((unsigned char)*p) != tolower((unsigned char)*s))) return 0;
    }
    return !*s;
}

static int name_order(const void *a, const void *b)
{
    int c = strcasecmp(*(char *const *)a, *(char *const *)b);
    return c ? c : strcmp(*(char *const *)a, *(char *const *)b);
}

static void filetime(uint32_t ft[2], struct timespec t)
{
    uint64_t v = (uint64_t)t.tv_sec * 10000000ull + t.tv_nsec / 100 + 116444736000000000ull;
    ft[0] = (uint32_t)v;
    ft[1] = (uint32_t)(v >> 32);
}

/* Windows-style attributes of a path: FILE_ATTRIBUTE_DIRECTORY or FILE_ATTRIBUTE_ARCHIVE. */
static uint32_t attributes(const struct stat *st) { return S_ISDIR(st->st_mode) ? 0x10 : 0x20; }

static int find_fill(find_t *f, FIND_DATA *d)
{
    if (f->next >= f->n) return 0;
    const char *name = f->names[f->next++];
    char *full;
    struct stat st;
    memset(d, 0, sizeof *d);
    if (asprintf(&full, "%s/%s", f->dir, name) >= 0) {
        if (stat(full, &st) == 0 || lstat(full, &st) == 0) {
            d->dwFileAttributes = attributes(&st);
            filetime(d->ftCreationTime, st.st_ctim);
            filetime(d->ftLastAccessTime, st.st_atim);
            filetime(d->ftLastWriteTime, st.st_mtim);
            if (!S_ISDIR(st.st_mode)) { d->nFileSizeHigh = (uint64_t)st.st_size >> 32; d->nFileSizeLow = (uint32_t)st.st_size; }
        }
        free(full);
    }
    copy_u8(d->cFileName, sizeof d->cFileName, name, strlen(name));
    return 1;
}

static void find_free(find_t *f) { for (int i = 0; i < f->n; i++) free(f->names[i]); free(f->names); free(f->dir); free(f); }

API intptr_t FindFirstFile(const char *lpFileName, FIND_DATA *lpFindFileData)
{
    if (!lpFileName || !lpFindFileData) { errno = ERROR_INVALID_PARAMETER; return -1; }
    char *path = unix_path(lpFileName), *slash = strrchr(path, '/');
    const char *pattern = slash ? slash + 1 : path;
    find_t *f = calloc(1, sizeof *f);
    f->dir = strdup(slash ? (slash == path ? "/" : (*slash = 0, path)) : ".");
    DIR *dir = opendir(f->dir);
    struct dirent *e;
    if (!dir) { free(path); find_free(f); errno = ERROR_PATH_NOT_FOUND; return -1; }
    while ((e = readdir(dir)))
        if (wild(pattern, e->d_name)) { f->names = realloc(f->names, (f->n + 1) * sizeof *f->names); f->names[f->n++] = strdup(e->d_name); }
    closedir(dir);
    free(path);
    if (!f->n) { find_free(f); errno = ERROR_FILE_NOT_FOUND; return -1; }
    qsort(f->names, f->n, sizeof *f->names, name_order);
    find_fill(f, lpFindFileData);
    pthread_mutex_lock(&lock);
    uintptr_t h = handle_new(H_FIND);
    handle_get(h, H_FIND)->find = f;
    pthread_mutex_unlock(&lock);
    return h;
}

API int32_t FindNextFile(intptr_t hFindFile, FIND_DATA *lpFindFileData)
{
    pthread_mutex_lock(&lock);
    handle_t *hd = handle_get(hFindFile, H_FIND);
    int ok = hd && lpFindFileData && find_fill(hd->find, lpFindFileData);
    pthread_mutex_unlock(&lock);
    errno = !hd ? ERROR_INVALID_HANDLE : ok ? 0 : ERROR_NO_MORE_FILES;
    return ok;
}

API int32_t FindClose(intptr_t hFindFile)
{
    pthread_mutex_lock(&lock);
    handle_t *hd = handle_get(hFindFile, H_FIND);
    if (hd) { find_free(hd->find); hd->kind = H_FREE; }
    pthread_mutex_unlock(&lock);
    return hd != NULL;
}

/* CharSet.Unicode: INVALID_FILE_ATTRIBUTES (-1) for a missing path. A symbolic link is
   FILE_ATTRIBUTE_REPARSE_POINT besides its target's attributes, as a Windows directory link. */
API int32_t GetFileAttributesW(const WCHAR *lpFileName)
{
    struct stat st;
    if (!lpFileName) return -1;
    char *s = u16to8(lpFileName), *p = unix_path(s);
    int rc = lstat(p, &st) != 0 ? -1 : !S_ISLNK(st.st_mode) ? (int)attributes(&st) : stat(p, &st) == 0 ? (int)attributes(&st) | 0x400 : 0x400;
    free(s);
    free(p);
    if (rc == -1) errno = ERROR_FILE_NOT_FOUND;
    return rc;
}

/* Directory links (CharSet.Unicode): CreateSymbolicLinkW makes a symbolic link, CreateFileW opens
   a path (following a link unless FILE_FLAG_OPEN_REPARSE_POINT) for GetFinalPathNameByHandleW,
   which gives the opened path as "\\?\C:\x\y", and RemoveDirectoryW removes a link or an
   empty folder. A file handle is its descriptor plus FILE_HANDLE_BASE, closed by CloseHandle. */
#define FILE_HANDLE_BASE 0x40000000
API int32_t CreateSymbolicLinkW(const WCHAR *lpSymlinkFileName, const WCHAR *lpTargetFileName, uint32_t dwFlags)
{
    if (!lpSymlinkFileName || !lpTargetFileName) { errno = ERROR_INVALID_PARAMETER; return 0; }
    char *l8 = u16to8(lpSymlinkFileName), *t8 = u16to8(lpTargetFileName), *link = unix_path(l8), *target = unix_path(t8);
    int ok = symlink(target, link) == 0;
    int err = errno;
    free(l8); free(t8); free(link); free(target);
    if (!ok) errno = err == EEXIST ? 183 : err == ENOENT ? ERROR_PATH_NOT_FOUND : ERROR_ACCESS_DENIED;  /* 183: ERROR_ALREADY_EXISTS */
    return ok;
}

API intptr_t CreateFileW(const WCHAR *lpFileName, uint32_t dwDesiredAccess, uint32_t dwShareMode, void *lpSecurityAttributes,
                         uint32_t dwCreationDisposition, uint32_t dwFlagsAndAttributes, intptr_t hTemplateFile)
{
    if (!lpFileName || dwCreationDisposition != 3) { errno = ERROR_INVALID_PARAMETER; return -1; }  /* OPEN_EXISTING only */
    char *s = u16to8(lpFileName), *p = unix_path(s);
    int fd = open(p, O_PATH | O_CLOEXEC | (dwFlagsAndAttributes & 0x200000 ? O_NOFOLLOW : 0));  /* FILE_FLAG_OPEN_REPARSE_POINT */
    free(s);
    free(p);
    if (fd < 0) { errno = ERROR_FILE_NOT_FOUND; return -1; }
    return FILE_HANDLE_BASE + fd;
}

API uint32_t GetFinalPathNameByHandleW(intptr_t hFile, WCHAR *lpszFilePath, uint32_t cchFilePath, uint32_t dwFlags)
{
    char proc[64], path[PATH_MAX], *win;
    ssize_t n = -1;
    if (hFile >= FILE_HANDLE_BASE) {
        snprintf(proc, sizeof proc, "/proc/self/fd/%ld", (long)(hFile - FILE_HANDLE_BASE));
        n = readlink(proc, path, sizeof path - 1);
    }
    if (n <= 0) { errno = ERROR_INVALID_HANDLE; return 0; }
    path[n] = 0;
    if (asprintf(&win, "\\\\?\\C:%s", path) < 0) return 0;
    for (char *c = win + 6; *c; c++) if (*c == '/') *c = '\\';
    size_t len;
    WCHAR *w = u8to16n(win, strlen(win), &len);
    free(win);
    uint32_t rc = (uint32_t)len;
    if (len < cchFilePath && lpszFilePath) memcpy(lpszFilePath, w, (len + 1) * sizeof *w);
    else rc = (uint32_t)len + 1;
    free(w);
    return rc;
}

API int32_t CloseHandle(intptr_t hObject)
{
    if (hObject < FILE_HANDLE_BASE || close(hObject - FILE_HANDLE_BASE) != 0) { errno = ERROR_INVALID_HANDLE; return 0; }
    return 1;
}

API int32_t RemoveDirectoryW(const WCHAR *lpPathName)
{
    struct stat st;
    if (!lpPathName) { errno = ERROR_INVALID_PARAMETER; return 0; }
    char *s = u16to8(lpPathName), *p = unix_path(s);
    size_t n = strlen(p);
    while (n > 1 && p[n - 1] == '/') p[--n] = 0;
    int ok = lstat(p, &st) == 0 && (S_ISLNK(st.st_mode) ? unlink(p) : rmdir(p)) == 0;
    int err = errno;
    free(s);
    free(p);
    if (!ok) errno = err == ENOENT ? ERROR_FILE_NOT_FOUND : err == ENOTEMPTY ? 145 : ERROR_ACCESS_DENIED;  /* 145: ERROR_DIR_NOT_EMPTY */
    return ok;
}

/* CharSet.Auto (UTF-8). There are no short names here: an existing path is its own long form. */
API int32_t GetLongPathNameW(const char *lpszShortPath, char *lpszLongPath, int32_t cchBuffer)
{
    struct stat st;
    if (!lpszShortPath) { errno = ERROR_INVALID_PARAMETER; return 0; }
    char *p = unix_path(lpszShortPath);
    int exists = stat(p, &st) == 0;
    free(p);
    if (!exists) { errno = ERROR_FILE_NOT_FOUND; return 0; }
    size_t n = strlen(lpszShortPath);
    if (!lpszLongPath || (size_t)cchBuffer < n + 1) return n + 1;
    memmove(lpszLongPath, lpszShortPath, n + 1);
    return n;
}

/* ---------- shell32 ---------- */

/* CSIDL numbers -> this machine's folders, the ones Mono's Environment.GetFolderPath gives. */
API int32_t SHGetFolderPathA(int32_t hwndOwner, int32_t nFolder, int32_t hToken, int32_t dwFlags, char *pszPath)
{
    const char *home = getenv("HOME"), *cfg = getenv("XDG_CONFIG_HOME"), *data = getenv("XDG_DATA_HOME");
    char *path = NULL;
    int rc;
    if (!home) home = "/";
    switch (nFolder & 0xFF) {
    case 0: case 16: rc = asprintf(&path, "%s/Desktop", home); break;
    case 5: case 40: path = strdup(home); break;
    case 13: rc = asprintf(&path, "%s/Music", home); break;
    case 14: rc = asprintf(&path, "%s/Videos", home); break;
    case 20: rc = asprintf(&path, "%s/.fonts", home); break;
    case 21: rc = asprintf(&path, "%s/Templates", home); break;
    case 26: rc = cfg && *cfg ? (path = strdup(cfg), 0) : asprintf(&path, "%s/.config", home); break;
    case 28: rc = data && *data ? (path = strdup(data), 0) : asprintf(&path, "%s/.local/share", home); break;
    case 35: path = strdup("/usr/share"); break;
    case 39: rc = asprintf(&path, "%s/Pictures", home); break;
    case 45: path = strdup("/usr/share/templates"); break;
    }
    (void)rc;
    if (!path) return (int32_t)0x80004005; /* E_FAIL: no such folder on this machine */
    struct stat st;
    int exists = stat(path, &st) == 0;
    if (pszPath) copy_u8(pszPath, 260, path, strlen(path));
    free(path);
    return exists ? 0 : 1; /* S_FALSE: the folder does not exist */
}

typedef struct {
    void *hwnd;
    uint32_t wFunc;
    const WCHAR *pFrom, *pTo;
    uint16_t fFlags;
    int32_t fAnyOperationsAborted;
    void *hNameMappings;
    const WCHAR *lpszProgressTitle;
} SHFILEOPSTRUCTW;

static int remove_entry(const char *p, const struct stat *st, int flag, struct FTW *ftw) { return remove(p); }

/* Moves a path into the freedesktop trash ($XDG_DATA_HOME or ~/.local/share, then Trash/). */
static int to_trash(const char *path)
{
    const char *data = getenv("XDG_DATA_HOME"), *home = getenv("HOME");
    char *trash, *files, *info, *dest = NULL, *infofile = NULL, *abs = realpath(path, NULL);
    const char *base = strrchr(path, '/') ? strrchr(path, '/') + 1 : path;
    int rc = -1;
    if (!abs) return -1;
    if ((data && *data ? asprintf(&trash, "%s/Trash", data) : asprintf(&trash, "%s/.local/share/Trash", home ? home : "/tmp")) < 0) { free(abs); return -1; }
    if (asprintf(&files, "%s/files", trash) >= 0 && asprintf(&info, "%s/info", trash) >= 0) {
        mkdirs(files);
        mkdirs(info);
        for (int i = 1; i < 10000 && rc; i++) {
            free(dest); free(infofile);
            if (asprintf(&dest, i == 1 ? "%s/%s" : "%s/%s.%d", files, base, i) < 0) break;
            if (asprintf(&infofile, i == 1 ? "%s/%s.trashinfo" : "%s/%s.%d.trashinfo", info, base, i) < 0) break;
            struct stat st;
            if (lstat(dest, &st) == 0 || lstat(infofile, &st) == 0) continue;
            FILE *f = fopen(infofile, "wx");
            if (!f) continue;
            char when[32];
            time_t now = time(NULL);
            strftime(when, sizeof when, "%Y-%m-%dT%H:%M:%S", localtime(&now));
            fputs("[Trash Info]\nPath=", f);
            for (const unsigned char *c = (const unsigned char *)abs; *c; c++)
                if (isalnum(*c) || strchr("/-_.~", *c)) fputc(*c, f); else fprintf(f, "%%%02X", *c);
            fprintf(f, "\nDeletionDate=%s\n", when);
            fclose(f);
            rc = rename(path, dest);
            if (rc) { unlink(infofile); break; }
        }
        free(files);
        free(info);
    }
    free(dest); free(infofile); free(trash); free(abs);
    return rc;
}

/*
 * FO_DELETE of each path in pFrom (a double-NUL list): with FOF_ALLOWUNDO (0x40) into the trash,
 * otherwise deleted with everything below it. When the trash can't take it, the path is deleted
 * outright, unless FOF_WANTNUKEWARNING (0x4000) asks first; then it stays (ERROR_CANCELLED).
 */
API int32_t SHFileOperation(SHFILEOPSTRUCTW *op)
{
    int rc = 0;
    if (!op || !op->pFrom) return ERROR_INVALID_PARAMETER;
    if (op->wFunc != 3) return ERROR_CALL_NOT_IMPLEMENTED;
    op->fAnyOperationsAborted = 0;
    for (const WCHAR *w = op->pFrom; *w; w += wlen(w) + 1) {
        char *s = u16to8(w), *p = unix_path(s);
        struct stat st;
        size_t n = strlen(p);
        while (n > 1 && p[n - 1] == '/') p[--n] = 0;
        if (lstat(p, &st) != 0) rc = ERROR_FILE_NOT_FOUND;
        else if (!(op->fFlags & 0x40) || to_trash(p) != 0) {
            if (op->fFlags & 0x40 && op->fFlags & 0x4000) { rc = 1223; op->fAnyOperationsAborted = 1; }
            else if (nftw(p, remove_entry, 16, FTW_DEPTH | FTW_PHYS) != 0) rc = ERROR_ACCESS_DENIED;
        }
        free(s);
        free(p);
    }
    return rc;
}

/* Ansi ShellExecuteA: nothing is started from here; SE_ERR_NOASSOC (31, a failure <= 32). When
   $ALTERIX_SHELL_LOG names a file, the request is added to it as a line "operation<TAB>file". */
API intptr_t ShellExecuteA(int32_t hwnd, const char *lpOperation, const char *lpFile, const char *lpParameters, const char *lpDirectory, int32_t nShowCmd)
{
    const char *log = getenv("ALTERIX_SHELL_LOG");
    FILE *f = log && *log ? fopen(log, "a") : NULL;
    if (f) {
        fprintf(f, "%s\t%s\n", lpOperation ? lpOperation : "", lpFile ? lpFile : "");
        fclose(f);
    }
    return 31;
}

/* Unicode. CommandLineToArgvW's rules; one malloc block that Marshal.FreeHGlobal releases. */
API WCHAR **CommandLineToArgvW(const WCHAR *lpCmdLine, int32_t *pNumArgs)
{
    WCHAR **args = NULL, *q;
    size_t n = lpCmdLine ? wlen(lpCmdLine) : 0;
    int count = 0, max;
    if (!pNumArgs) { errno = ERROR_INVALID_PARAMETER; return NULL; }
    if (!n) {
        char exe[PATH_MAX];
        ssize_t k = readlink("/proc/self/exe", exe, sizeof exe - 1);
        size_t units;
        WCHAR *w = u8to16n(exe, k > 0 ? k : 0, &units);
        args = malloc(2 * sizeof *args + (units + 1) * 2);
        args[0] = (WCHAR *)(args + 2);
        memcpy(args[0], w, (units + 1) * 2);
        args[1] = NULL;
        free(w);
        *pNumArgs = 1;
        return args;
    }
    max = n / 2 + 2;
    args = malloc(max * sizeof *args + (n + max) * 2);
    q = (WCHAR *)(args + max);
    const WCHAR *p = lpCmdLine;
    /* The program name: up to the closing quote, or to the first blank; no escapes. */
    args[count++] = q;
    if (*p == '"') { for (p++; *p && *p != '"'; ) *q++ = *p++; if (*p) p++; }
    else while (*p && *p != ' ' && *p != '\t') *q++ = *p++;
    *q++ = 0;
    for (;;) {
        while (*p == ' ' || *p == '\t') p++;
        if (!*p) break;
        int inq = 0;
        args[count++] = q;
        while (*p && (inq || (*p != ' ' && *p != '\t'))) {
            if (*p == '\\') {
                int bs = 0;
                while (*p == '\\') { bs++; p++; }
                /* 2n backslashes before a quote give n and the quote still counts; 2n+1 give n and a quote. */
                for (int i = 0; i < (*p == '"' ? bs / 2 : bs); i++) *q++ = '\\';
                if (*p == '"' && bs % 2) { *q++ = '"'; p++; }
            } else if (*p == '"') {
                if (inq && p[1] == '"') { *q++ = '"'; p += 2; }
                else { inq = !inq; p++; }
            } else *q++ = *p++;
        }
        *q++ = 0;
    }
    args[count] = NULL;
    *pNumArgs = count;
    return args;
}

/* Icons: none can be made here. These are the documented "no icon" answers. */
API intptr_t ExtractIcon(intptr_t hInst, const char *lpszExeFileName, int32_t nIconIndex) { return 0; }
API uint32_t ExtractIconEx(const char *lpszFile, int32_t nIconIndex, intptr_t *phiconLarge, intptr_t *phiconSmall, uint32_t nIcons) { return 0; }
API int32_t SHDefExtractIconW(const char *pszIconFile, int32_t iIndex, uint32_t uFlags, intptr_t *phiconLarge, intptr_t *phiconSmall, uint32_t nIconSize)
{
    return (int32_t)0x80004005; /* E_FAIL */
}
/* Unicode: no dialog can be shown; 0 is the cancel/failure answer. */
API int32_t PickIconDlg(intptr_t hwnd, WCHAR *pszIconPath, int32_t cchIconPath, int32_t *piIconIndex) { return 0; }

/* ---------- shlwapi ---------- */

/* LPTStr (UTF-8 under Mono): the text after the first blank outside quotes, or the final NUL. */
API char *PathGetArgsW(char *pszPath)
{
    int inq = 0;
    if (!pszPath) return NULL;
    for (; *pszPath; pszPath++) {
        if (*pszPath == '"') inq = !inq;
        else if (*pszPath == ' ' && !inq) return pszPath + 1;
    }
    return pszPath;
}

API void PathRemoveArgsW(char *pszPath)
{
    if (!pszPath) return;
    char *args = PathGetArgsW(pszPath);
    if (*args) args[-1] = 0;
    else if (args > pszPath && args[-1] == ' ') args[-1] = 0;
}

/* Unicode: there are no package resources here; E_FAIL. */
API int32_t SHLoadIndirectString(const WCHAR *pszSource, WCHAR *pszOutBuf, uint32_t cchOutBuf, void *ppvReserved)
{
    if (pszOutBuf && cchOutBuf) *pszOutBuf = 0;
    return (int32_t)0x80004005;
}

/* ---------- user32 (no system menu here: the documented failure values) ---------- */

API intptr_t GetSystemMenu(intptr_t hWnd, int32_t bRevert) { return 0; }
API int32_t GetMenuItemCount(intptr_t hMenu) { errno = 1401; return -1; }  /* ERROR_INVALID_MENU_HANDLE */
API intptr_t RemoveMenu(intptr_t hMenu, int32_t uPosition, int64_t uFlags) { return 0; }
API int32_t EnableMenuItem(intptr_t hMenu, int32_t uIDEnableItem, int32_t uEnable) { return -1; }
API int32_t DrawMenuBar(intptr_t hWnd) { return 0; }
API int32_t DestroyIcon(intptr_t hIcon) { errno = ERROR_INVALID_HANDLE; return 0; }

/* ---------- wintrust ---------- */

/* No trust provider here: TRUST_E_PROVIDER_UNKNOWN, so nothing counts as trusted. */
API int32_t WinVerifyTrust(intptr_t hwnd, void *pgActionID, void *pWVTData) { return (int32_t)0x800B0001; }
