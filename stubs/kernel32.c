/* Stand-in for KERNEL32.DLL's profile functions (GetPrivateProfileString, GetPrivateProfileInt,
 * WritePrivateProfileString) used by clsIni (src/idrawIO.vb), for running drawork under Mono on
 * Linux, where there is no KERNEL32. Preloaded with LD_PRELOAD so Mono finds these symbols.
 *   build: gcc -shared -fPIC -O2 -o stubs/libkernel32.so stubs/kernel32.c
 *   run:   LD_PRELOAD=/abs/path/stubs/libkernel32.so mono drawork.exe
 * Mono passes strings as UTF-8; '\' in file names is taken as '/'. Sizes/counts are in bytes. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Whole file as a NUL-terminated buffer ("" if it cannot be read); *path gets the fixed name. */
static char *load(const char *file, char **path, long *len) {
    char *p = strdup(file ? file : ""), *q, *buf;
    FILE *f;
    for (q = p; *q; q++) if (*q == '\\') *q = '/';
    *path = p; *len = 0;
    if (!(f = fopen(p, "rb"))) return calloc(1, 1);
    fseek(f, 0, SEEK_END); *len = ftell(f); fseek(f, 0, SEEK_SET);
    if (*len < 0) *len = 0;
    buf = malloc(*len + 1);
    *len = (long)fread(buf, 1, *len, f); buf[*len] = 0;
    fclose(f);
    return buf;
}

static void trim(const char **b, const char **e) {
    while (*b < *e && (**b == ' ' || **b == '\t' || **b == '\r')) (*b)++;
    while (*e > *b && ((*e)[-1] == ' ' || (*e)[-1] == '\t' || (*e)[-1] == '\r')) (*e)--;
}

static int same(const char *b, const char *e, const char *name) {
    return name && (size_t)(e - b) == strlen(name) && strncasecmp(b, name, e - b) == 0;
}

/* Where things are: s0/s1 = section header start / end of section (next header or EOF),
 * ins = just after its last non-blank line; k0/k1 = key line start / start of next line,
 * v0/v1 = trimmed value. Offsets are -1 when not found. Returns 1 if the key was found. */
typedef struct { long s0, s1, ins, k0, k1; const char *v0, *v1; } Loc;

static int find(const char *buf, const char *app, const char *key, Loc *L) {
    const char *ln = buf, *nx, *b, *e, *eq;
    int in = 0;
    L->s0 = L->s1 = L->ins = L->k0 = L->k1 = -1;
    for (; *ln; ln = nx) {
        nx = strchr(ln, '\n'); nx = nx ? nx + 1 : ln + strlen(ln);
        b = ln; e = nx; if (e > b && e[-1] == '\n') e--;
        trim(&b, &e);
        if (b < e && *b == '[' && memchr(b, ']', e - b)) {
            if (in) break;                       /* next section: ours ends here */
            e = memchr(b, ']', e - b); b++; trim(&b, &e);
            if ((in = same(b, e, app))) { L->s0 = ln - buf; L->ins = nx - buf; }
            continue;
        }
        if (!in || b == e) continue;
        L->ins = nx - buf;
        if (L->k0 < 0 && (eq = memchr(b, '=', e - b))) {
            const char *kb = b, *ke = eq;
            trim(&kb, &ke);
            if (same(kb, ke, key)) { L->k0 = ln - buf; L->k1 = nx - buf; L->v0 = eq + 1; L->v1 = e; trim(&L->v0, &L->v1); }
        }
    }
    if (in) L->s1 = ln - buf;
    return L->k0 >= 0;
}

/* Copy (truncated) value or default into out; returns bytes copied, or -1 if key missing and !def. */
static int get(const char *app, const char *key, const char *def, char *out, int size, const char *file) {
    char *path; long len; Loc L;
    char *buf = load(file, &path, &len);
    const char *v = def, *ve;
    int n = -1;
    if (find(buf, app, key, &L)) {
        v = L.v0; ve = L.v1;
        if (ve - v >= 2 && (*v == '"' || *v == '\'') && ve[-1] == *v) { v++; ve--; }  /* "quoted" */
    } else if (v) ve = v + strlen(v);
    if (v && out && size > 0) {
        n = (int)(ve - v) < size - 1 ? (int)(ve - v) : size - 1;
        while (n > 0 && n < ve - v && (v[n] & 0xC0) == 0x80) n--;   /* don't split a UTF-8 char */
        memcpy(out, v, n); out[n] = 0;
    }
    free(buf); free(path);
    return n;
}

int GetPrivateProfileString(const char *app, const char *key, const char *def, char *out, int size, const char *file) {
    return get(app, key, def ? def : "", out, size, file);
}

int GetPrivateProfileInt(const char *app, const char *key, int def, const char *file) {
    char tmp[64];
    return get(app, key, NULL, tmp, sizeof tmp, file) < 0 ? def : atoi(tmp);
}

/* app NULL: nothing to flush; key NULL: delete section; val NULL: delete key. */
int WritePrivateProfileString(const char *app, const char *key, const char *val, const char *file) {
    char *path; long len, a, b; Loc L;
    char *buf, *add = NULL;
    const char *nl;
    FILE *f;
    int ok = 0, n;
    if (!app) return 1;
    buf = load(file, &path, &len);
    nl = strstr(buf, "\r\n") ? "\r\n" : "\n";
    find(buf, app, key, &L);
    if (!key) { a = L.s0; b = L.s1; }            /* -1/-1 when absent: nothing to remove */
    else if (!val) { a = L.k0; b = L.k1; }
    else {
        add = malloc(strlen(app) + strlen(key) + strlen(val) + 16);
        if (L.k0 >= 0) { a = L.k0; b = L.k1; } else a = b = (L.s0 >= 0 ? L.ins : len);
        n = sprintf(add, "%s", a > 0 && buf[a - 1] != '\n' ? nl : "");  /* end an unterminated line */
        if (L.s0 < 0) n += sprintf(add + n, "[%s]%s", app, nl);
        sprintf(add + n, "%s=%s%s", key, val, nl);
    }
    if (a < 0) { free(buf); free(path); return 1; }
    if ((f = fopen(path, "wb"))) {
        ok = fwrite(buf, 1, a, f) == (size_t)a;
        if (add) ok &= fputs(add, f) >= 0;
        ok &= fwrite(buf + b, 1, len - b, f) == (size_t)(len - b);
        ok &= fclose(f) == 0;
    }
    free(add); free(buf); free(path);
    /* Mono copies a VB ByVal String back from this buffer, one byte per character, and throws on
     * a cut UTF-8 sequence: leave one ASCII byte per character (only clsIni's local copy sees it). */
    if (val) for (n = 0; val[n]; n++) if (val[n] & 0x80) {
        char *w = (char *)val; const char *r = val;
        for (; *r; r++) {
            if ((*r & 0xF8) == 0xF0) *w++ = '?';          /* a surrogate pair is two characters */
            if ((*r & 0xC0) != 0x80) *w++ = (*r & 0x80) ? '?' : *r;
        }
        *w = 0; break;
    }
    return ok;
}
