/* Stand-in for the kernel32.dll functions the suite calls (Windows only): the INI-file API
 * (GetPrivateProfileStringA, WritePrivateProfileStringA, GetPrivateProfileSectionA), doing the
 * real reading and writing of INI files, and SetProcessWorkingSetSize, which has nothing to trim
 * here and reports success. Mapped in by the callers' .dll.config (Mono <dllmap>). */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct { char **lines; int count; } ini_t;

/* Windows takes both separators; Mono hands the path over unchanged. */
static char *native_path(const char *path)
{
    char *p = strdup(path ? path : ""), *c;
    for (c = p; *c; c++) if (*c == '\\') *c = '/';
    return p;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

static void ini_load(ini_t *ini, const char *file)
{
    char *path = native_path(file), buf[65536];
    FILE *f = fopen(path, "r");
    ini->lines = NULL; ini->count = 0;
    free(path);
    if (!f) return;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        ini->lines = realloc(ini->lines, sizeof(char *) * (ini->count + 1));
        ini->lines[ini->count++] = strdup(buf);
    }
    fclose(f);
}

static int ini_save(ini_t *ini, const char *file)
{
    char *path = native_path(file);
    FILE *f = fopen(path, "w");
    int i;
    free(path);
    if (!f) return 0;
    for (i = 0; i < ini->count; i++) if (ini->lines[i]) fprintf(f, "%s\r\n", ini->lines[i]);
    fclose(f);
    return 1;
}

static void ini_free(ini_t *ini)
{
    int i;
    for (i = 0; i < ini->count; i++) free(ini->lines[i]);
    free(ini->lines);
}

/* Is line a "[section]" header, and which one? Copies the name into name. */
static int is_section(const char *line, char *name, size_t size)
{
    char tmp[4096], *t, *e;
    strncpy(tmp, line, sizeof tmp - 1); tmp[sizeof tmp - 1] = 0;
    t = trim(tmp);
    if (*t != '[' || !(e = strchr(t, ']'))) return 0;
    *e = 0;
    strncpy(name, trim(t + 1), size - 1); name[size - 1] = 0;
    return 1;
}

/* Splits "key=value" into trimmed key and value; 0 for comments and lines without "=". */
static int is_entry(const char *line, char *key, size_t ksize, char *value, size_t vsize)
{
    char tmp[65536], *t, *eq, *v;
    size_t n;
    strncpy(tmp, line, sizeof tmp - 1); tmp[sizeof tmp - 1] = 0;
    t = trim(tmp);
    if (*t == ';' || *t == '[' || !(eq = strchr(t, '='))) return 0;
    *eq = 0;
    strncpy(key, trim(t), ksize - 1); key[ksize - 1] = 0;
    v = trim(eq + 1);
    n = strlen(v);
    if (n >= 2 && ((v[0] == '"' && v[n - 1] == '"') || (v[0] == '\'' && v[n - 1] == '\''))) {
        v[n - 1] = 0; v++;
    }
    strncpy(value, v, vsize - 1); value[vsize - 1] = 0;
    return 1;
}

/* Index of the section header, or -1. */
static int find_section(ini_t *ini, const char *section)
{
    char name[4096];
    int i;
    for (i = 0; i < ini->count; i++)
        if (ini->lines[i] && is_section(ini->lines[i], name, sizeof name) && !strcasecmp(name, section)) return i;
    return -1;
}

/* One past the last line of the section that starts at index start. */
static int section_end(ini_t *ini, int start)
{
    char name[4096];
    int i;
    for (i = start + 1; i < ini->count; i++)
        if (ini->lines[i] && is_section(ini->lines[i], name, sizeof name)) break;
    return i;
}

static int copy_out(char *dest, int size, const char *src)
{
    int n = (int)strlen(src);
    if (size <= 0) return 0;
    if (n > size - 1) n = size - 1;
    memcpy(dest, src, n);
    dest[n] = 0;
    return n;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *ret, int size, const char *file)
{
    ini_t ini;
    char k[4096], v[65536], d[65536];
    int s, e, i, n = -1;
    ini_load(&ini, file);
    if (section && key && (s = find_section(&ini, section)) >= 0) {
        e = section_end(&ini, s);
        for (i = s + 1; i < e && n < 0; i++)
            if (is_entry(ini.lines[i], k, sizeof k, v, sizeof v) && !strcasecmp(k, key)) n = copy_out(ret, size, v);
    }
    ini_free(&ini);
    if (n >= 0) return n;
    strncpy(d, def ? def : "", sizeof d - 1); d[sizeof d - 1] = 0;
    return copy_out(ret, size, trim(d));
}

int GetPrivateProfileSectionA(const char *section, char *ret, int size, const char *file)
{
    ini_t ini;
    char k[4096], v[65536];
    int s, e, i, pos = 0, len;
    if (size < 2) return 0;
    ini_load(&ini, file);
    if (section && (s = find_section(&ini, section)) >= 0) {
        e = section_end(&ini, s);
        for (i = s + 1; i < e; i++) {
            if (!is_entry(ini.lines[i], k, sizeof k, v, sizeof v)) continue;
            len = (int)(strlen(k) + 1 + strlen(v));
            if (pos + len + 2 > size) break; /* Windows truncates and returns size - 2 */
            pos += sprintf(ret + pos, "%s=%s", k, v) + 1;
        }
    }
    ini_free(&ini);
    ret[pos] = 0;
    if (pos == 0) ret[1] = 0;
    return pos;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    ini_t ini;
    char k[4096], v[65536], *line;
    int s, e, i, ok;
    if (!section) return 0;
    ini_load(&ini, file);
    s = find_section(&ini, section);
    if (s < 0) {
        if (!key || !value) { ini_free(&ini); return 1; }
        ini.lines = realloc(ini.lines, sizeof(char *) * (ini.count + 1));
        line = malloc(strlen(section) + 3);
        sprintf(line, "[%s]", section);
        ini.lines[ini.count] = line;
        s = ini.count++;
    }
    e = section_end(&ini, s);
    if (!key) { /* a missing key deletes the whole section */
        for (i = s; i < e; i++) { free(ini.lines[i]); ini.lines[i] = NULL; }
    } else {
        for (i = s + 1; i < e; i++)
            if (is_entry(ini.lines[i], k, sizeof k, v, sizeof v) && !strcasecmp(k, key)) break;
        if (i < e) {
            free(ini.lines[i]);
            ini.lines[i] = NULL;
        } else if (value) {
            /* new keys go after the section's last entry, before trailing blank lines */
            while (e > s + 1 && ini.lines[e - 1] && !*trim(strcpy(v, ini.lines[e - 1]))) e--;
            ini.lines = realloc(ini.lines, sizeof(char *) * (ini.count + 1));
            memmove(ini.lines + e + 1, ini.lines + e, sizeof(char *) * (ini.count - e));
            ini.count++;
            i = e;
        }
        if (value) {
            line = malloc(strlen(key) + strlen(value) + 2);
            sprintf(line, "%s=%s", key, value);
            ini.lines[i] = line;
        }
    }
    ok = ini_save(&ini, file);
    ini_free(&ini);
    return ok;
}

int SetProcessWorkingSetSize(void *process, int minimum, int maximum)
{
    (void)process; (void)minimum; (void)maximum;
    return 1;
}
