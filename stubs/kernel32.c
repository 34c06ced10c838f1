/*
 * Stand-in for kernel32.dll's GetPrivateProfileStringA and WritePrivateProfileStringA, which do
 * not exist here (see README). They read and write real INI files by Windows' rules: section and
 * key names match without regard to case, a null value deletes the key, a null key deletes the
 * section, and a backslash in the path is a directory separator. Strings come from Mono as UTF-8,
 * the ANSI code page here, so the counts returned are characters (UTF-16 units), not bytes.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdint.h>

/* The path with backslashes turned into slashes (to free). */
static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

/* The whole file as one string (to free), or NULL when it cannot be read. */
static char *load(const char *path)
{
    FILE *f = fopen(path, "rb");
    char *text;
    long n;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    rewind(f);
    text = malloc(n + 1);
    n = (long)fread(text, 1, n, f);
    text[n] = 0;
    fclose(f);
    return text;
}

static void trim(const char **s, const char **e)
{
    while (*s < *e && (**s == ' ' || **s == '\t')) (*s)++;
    while (*e > *s && ((*e)[-1] == ' ' || (*e)[-1] == '\t' || (*e)[-1] == '\r')) (*e)--;
}

/* Splits the line at p into its trimmed text [s, e) and returns the start of the next line. */
static const char *line(const char *p, const char **s, const char **e)
{
    const char *nl = strchr(p, '\n');
    *s = p;
    *e = nl ? nl : p + strlen(p);
    trim(s, e);
    return nl ? nl + 1 : *e + strlen(*e);
}

/* For a section header, narrows [s, e) to the name between the brackets. */
static int header(const char **s, const char **e)
{
    const char *close = *e;
    if (*s == *e || **s != '[') return 0;
    while (close > *s + 1 && close[-1] != ']') close--;
    if (close > *s + 1) *e = close - 1;
    (*s)++;
    trim(s, e);
    return 1;
}

static int same(const char *s, const char *e, const char *name)
{
    return name && strlen(name) == (size_t)(e - s) && strncasecmp(s, name, e - s) == 0;
}

/* For an entry line [s, e), sets *k to the end of its key and returns the start of its value. */
static const char *entry(const char *s, const char *e, const char **k)
{
    const char *eq = memchr(s, '=', e - s);
    *k = eq ? eq : e;
    trim(&s, k);
    return eq ? eq + 1 : e;
}

static uint32_t chars(const char *s, size_t n)
{
    uint32_t count = 0;
    for (; n--; s++)
        if ((*s & 0xC0) != 0x80) count += (*s & 0xF8) == 0xF0 ? 2 : 1;
    return count;
}

/*
 * Mono hands each ByVal String of a VB Declare over as a UTF-8 copy, and afterwards decodes as
 * many bytes of that copy as the string had characters back into the caller's variable, throwing
 * on a cut character. A name is not read again after the call, so its copy is cut to whole
 * characters within that many bytes and the rest of them cleared.
 */
static void fit(char *s)
{
    size_t n = s ? strlen(s) : 0, c = chars(s, n), cut = c;
    if (c == n) return;
    while (cut > 0 && (s[cut] & 0xC0) == 0x80) cut--;
    memset(s + cut, 0, c - cut);
}

/* Copies at most size - 1 bytes (whole characters) and a NUL; returns the characters copied. */
static uint32_t put(char *buf, uint32_t size, const char *s, size_t n)
{
    if (size == 0) return 0;
    if (n > size - 1) {
        n = size - 1;
        while (n > 0 && (s[n] & 0xC0) == 0x80) n--;
    }
    memcpy(buf, s, n);
    buf[n] = 0;
    return chars(s, n);
}

/*
 * Copies the value of key in section app, without surrounding blanks or quotes, or else the
 * default without trailing blanks, into buf. Mono's marshalling of the program's Declares never
 * passes a null name, so the lists Windows gives for one are not made here.
 */
uint32_t GetPrivateProfileStringA(char *app, char *key, char *def, char *buf, uint32_t size, const char *file)
{
    if (!file) return 0;
    char *path = unix_path(file), *text = load(path);
    const char *p = text, *s, *e, *k, *v = NULL;
    uint32_t n;
    int in = 0;
    free(path);
    while (p && *p && !v) {
        p = line(p, &s, &e);
        if (header(&s, &e)) {
            in = same(s, e, app);
        } else if (in && s < e && (v = entry(s, e, &k), !same(s, k, key))) {
            v = NULL;
        }
    }
    if (v) {
        trim(&v, &e);
        if (e - v > 1 && (*v == '"' || *v == '\'') && e[-1] == *v) v++, e--;
    } else {
        v = def ? def : "";
        e = v + strlen(v);
        while (e > v && (e[-1] == ' ' || e[-1] == '\t')) e--;
    }
    n = put(buf, size, v, e - v);
    free(text);
    fit(app);
    fit(key);
    fit(def);
    return n;
}

/*
 * Sets key in section app to value, making the file, the section or the key as needed; a new key
 * goes after the last line of its section. A null value deletes the key, a null key deletes the
 * section, and a null app or file changes nothing. The file is written back as a whole.
 */
int32_t WritePrivateProfileStringA(char *app, char *key, char *value, const char *file)
{
    if (!file) return 0;
    char *path = unix_path(file), *text = load(path), *out, *kv;
    const char *p = text, *start, *s, *e, *k;
    size_t o = 0, ins = 0, n;
    int in = 0, found = 0, done = 0, blank, ok = 1;
    FILE *f;
    if (app && (text || (key && value))) {
        n = key && value ? strlen(key) + strlen(value) + 3 : 0;
        kv = malloc(n + 1);
        if (n) sprintf(kv, "%s=%s\r\n", key, value);
        out = malloc((text ? strlen(text) : 0) + strlen(app) + n + 8);
        while (p && *p) {
            start = p;
            p = line(p, &s, &e);
            blank = s == e;
            if (header(&s, &e)) {
                if (in && n && !done) {
                    memmove(out + ins + n, out + ins, o - ins);
                    memcpy(out + ins, kv, n);
                    o += n;
                    done = 1;
                }
                in = same(s, e, app);
                found |= in;
            } else if (in && key && !blank && !done && (entry(s, e, &k), same(s, k, key))) {
                memcpy(out + o, kv, n);
                o += n;
                ins = o;
                done = 1;
                continue;
            }
            if (in && !key) continue;
            memcpy(out + o, start, p - start);
            o += p - start;
            if (p[-1] != '\n') o += sprintf(out + o, "\r\n");
            if (in && !blank) ins = o;
        }
        if (in && n && !done) {
            memmove(out + ins + n, out + ins, o - ins);
            memcpy(out + ins, kv, n);
            o += n;
        } else if (!found && n) {
            o += sprintf(out + o, "[%s]\r\n%s", app, kv);
        }
        f = fopen(path, "wb");
        ok = f && fwrite(out, 1, o, f) == o;
        if (f) fclose(f);
        free(out);
        free(kv);
    }
    free(path);
    free(text);
    fit(app);
    fit(key);
    fit(value);
    return app && ok;
}
