/* Stands in for the Windows kernel32.dll under Mono on Linux: the two INI-file calls that
 * EXESQL's Module1 declares (GetPrivateProfileStringA, WritePrivateProfileStringA), over plain
 * INI files ([section] lines, key=value lines; names match without regard to case). Strings
 * are passed as Mono's ANSI, that is UTF-8; backslashes in file names are read as slashes. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static void unix_path(const char *in, char *out, size_t n)
{
    size_t i;
    for (i = 0; in[i] && i + 1 < n; i++) out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = 0;
}

/* Mono passes a VB Declare's ByVal String as a buffer that it reads back into the string after
 * the call, taking as many bytes as the string had characters; a cut UTF-8 sequence there throws.
 * Input strings are therefore left as ASCII; the callers pass them ByVal and read them no more. */
static void ascii_only(const char *s)
{
    char *p;
    for (p = (char *)s; p && *p; p++) if ((unsigned char)*p >= 0x80) *p = '?';
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Section name of a "[name]" line (in place), or NULL when the line is no section line. */
static char *section_of(char *line)
{
    char *s = trim(line), *e;
    if (*s != '[' || !(e = strchr(s, ']'))) return NULL;
    *e = 0;
    return trim(s + 1);
}

/* Does a "key=value" line carry this key? When it does and val is given, *val gets the value. */
static int key_is(const char *line, const char *key, char **val)
{
    char buf[4096], *eq, *k;
    snprintf(buf, sizeof buf, "%s", line);
    if (!(eq = strchr(buf, '='))) return 0;
    *eq = 0;
    k = trim(buf);
    if (strcasecmp(k, key) != 0) return 0;
    if (val) *val = trim(strchr(line, '=') + 1);
    return 1;
}

unsigned int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                                      char *ret, unsigned int size, const char *file)
{
    char path[4096], line[4096], copy[4096], *val = NULL, *sec;
    const char *src = def ? def : "";
    int in = 0;
    size_t n;
    FILE *f;
    unix_path(file, path, sizeof path);
    if ((f = fopen(path, "r")) != NULL) {
        while (fgets(line, sizeof line, f)) {
            char *l = line;
            if (!strncmp(l, "\xEF\xBB\xBF", 3)) l += 3;
            l[strcspn(l, "\r\n")] = 0;
            strcpy(copy, l);
            if ((sec = section_of(copy)) != NULL) { in = strcasecmp(sec, app) == 0; continue; }
            if (in && key_is(l, key, &val)) { src = val; break; }
        }
        fclose(f);
    }
    if (size == 0) return 0;
    n = strlen(src);
    if (n > size - 1) {
        n = size - 1;
        while (n > 0 && ((unsigned char)src[n] & 0xC0) == 0x80) n--;  /* whole characters only */
    }
    memcpy(ret, src, n);
    ret[n] = 0;
    ascii_only(app); ascii_only(key); ascii_only(def); ascii_only(file);
    return (unsigned int)n;
}

/* Sets key=value in the section (adding the key or the section when missing); a NULL value
 * removes the key. Returns nonzero when the file was written. */
int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    char path[4096], line[4096], copy[4096], *sec, *out = NULL;
    size_t len = 0;
    int in = 0, found_sec = 0, done = 0;
    FILE *f, *o;
    unix_path(file, path, sizeof path);
    o = open_memstream(&out, &len);
    if ((f = fopen(path, "r")) != NULL) {
        while (fgets(line, sizeof line, f)) {
            strcpy(copy, line);
            copy[strcspn(copy, "\r\n")] = 0;
            if ((sec = section_of(copy)) != NULL) {
                if (in && !done && value) { fprintf(o, "%s=%s\n", key, value); done = 1; }
                in = strcasecmp(sec, app) == 0;
                found_sec |= in;
            } else if (in && !done && key_is(line, key, NULL)) {
                if (value) fprintf(o, "%s=%s\n", key, value);
                done = 1;
                continue;
            }
            fputs(line, o);
            if (line[strlen(line) - 1] != '\n') fputc('\n', o);
        }
        fclose(f);
    }
    if (!done && value) {
        if (!found_sec) fprintf(o, "[%s]\n", app);
        fprintf(o, "%s=%s\n", key, value);
    }
    fclose(o);
    ascii_only(app); ascii_only(key); ascii_only(value); ascii_only(file);
    if ((f = fopen(path, "w")) == NULL) { free(out); return 0; }
    fwrite(out, 1, len, f);
    fclose(f);
    free(out);
    return 1;
}
