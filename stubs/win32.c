/*
 * Stand-in for the Windows DLLs that WebPDF calls on Mono (kernel32.dll and user32.dll are
 * mapped to this library in src/App.config):
 *   kernel32 GetPrivateProfileString / WritePrivateProfileString: real INI files, UTF-8 text
 *            (Mono hands the strings over as UTF-8 char*), sections and keys matched without
 *            regard to case. Mono copies every string argument back into the caller's variable
 *            by decoding as many bytes as the string had UTF-16 units, which throws when they
 *            end inside a character; the callers never read those arguments again, so each one
 *            is cut at the last whole character within that length (see give_back).
 *   user32   SetForegroundWindow, GetWindowLong, SetWindowLong: there is no window manager to
 *            ask, so they do nothing.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = '\0';
    return s;
}

/* Reads the whole file; *count gets the number of lines, split on \n with \r dropped. */
static char **read_lines(const char *file, int *count)
{
    FILE *f = fopen(file, "rb");
    char **lines = NULL, *text, *p;
    long size;
    *count = 0;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    fseek(f, 0, SEEK_SET);
    text = malloc(size + 1);
    size = (long)fread(text, 1, size, f);
    text[size] = '\0';
    fclose(f);
    for (p = text; *p;) {
        char *nl = strchr(p, '\n');
        size_t len = nl ? (size_t)(nl - p) : strlen(p);
        char *line = malloc(len + 1);
        memcpy(line, p, len);
        line[len] = '\0';
        if (len && line[len - 1] == '\r') line[len - 1] = '\0';
        lines = realloc(lines, sizeof(char *) * (*count + 1));
        lines[(*count)++] = line;
        p += len + (nl ? 1 : 0);
    }
    free(text);
    return lines;
}

static void free_lines(char **lines, int count)
{
    int i;
    for (i = 0; i < count; i++) free(lines[i]);
    free(lines);
}

/* 1 when the line is "[section]" with that name. */
static int is_section(const char *line, const char *section)
{
    char buf[4096], *t, *close;
    strncpy(buf, line, sizeof buf - 1);
    buf[sizeof buf - 1] = '\0';
    t = trim(buf);
    if (*t != '[' || !(close = strchr(t, ']'))) return 0;
    *close = '\0';
    return section == NULL || strcasecmp(trim(t + 1), section) == 0;
}

/* The value of "key=value" when the line holds that key, else NULL; points into the line. */
static char *key_value(char *line, const char *key)
{
    char *eq = strchr(line, '='), save;
    int same;
    if (!eq || *trim(line) == ';') return NULL;
    save = *eq;
    *eq = '\0';
    same = strcasecmp(trim(line), key) == 0;
    *eq = save;
    return same ? trim(eq + 1) : NULL;
}

/* Leaves the first (UTF-16 units) bytes of s as whole UTF-8 characters, the rest of them NUL. */
static void give_back(char *s)
{
    size_t len = strlen(s), units = 0, i, n;
    for (i = 0; i < len; i++) {
        unsigned char c = (unsigned char)s[i];
        if ((c & 0xC0) != 0x80) units += c >= 0xF0 ? 2 : 1;
    }
    for (i = 0; i < units; i += n) {
        unsigned char c = (unsigned char)s[i];
        n = c >= 0xF0 ? 4 : c >= 0xE0 ? 3 : c >= 0xC0 ? 2 : 1;
        if (i + n > units) break;
    }
    if (i < units) memset(s + i, 0, units - i);
}

int GetPrivateProfileString(const char *app, const char *key, const char *def,
                            char *ret, int size, const char *file)
{
    int count, i, in_section = 0, len;
    char **lines = read_lines(file, &count);
    const char *value = def ? def : "";
    char *found = NULL;
    for (i = 0; i < count && !found; i++) {
        if (is_section(lines[i], NULL)) in_section = is_section(lines[i], app);
        else if (in_section) {
            char *v = key_value(lines[i], key);
            if (v) found = strdup(v);
        }
    }
    if (found) value = found;
    if (size <= 0) len = 0;
    else {
        len = (int)strlen(value);
        if (len > size - 1) len = size - 1;
        memcpy(ret, value, len);
        ret[len] = '\0';
    }
    free(found);
    if (lines) free_lines(lines, count);
    give_back((char *)app);
    give_back((char *)key);
    if (def) give_back((char *)def);
    give_back((char *)file);
    return len;
}

int WritePrivateProfileString(const char *app, const char *key, const char *value, const char *file)
{
    int count, i, in_section = 0, section_end = -1, key_line = -1;
    char **lines = read_lines(file, &count);
    FILE *f;
    for (i = 0; i < count; i++) {
        if (is_section(lines[i], NULL)) {
            in_section = is_section(lines[i], app);
            if (in_section) section_end = i + 1;
        } else if (in_section) {
            char copy[8192];
            strncpy(copy, lines[i], sizeof copy - 1);
            copy[sizeof copy - 1] = '\0';
            if (key_value(copy, key)) key_line = i;
            if (*trim(copy)) section_end = i + 1;
        }
    }
    if (!(f = fopen(file, "wb"))) {
        if (lines) free_lines(lines, count);
        give_back((char *)value);
        give_back((char *)file);
        return 0;
    }
    for (i = 0; i < count; i++) {
        if (i == key_line) fprintf(f, "%s=%s\r\n", key, value);
        else fprintf(f, "%s\r\n", lines[i]);
        if (key_line < 0 && i + 1 == section_end) fprintf(f, "%s=%s\r\n", key, value);
    }
    if (section_end < 0) fprintf(f, "[%s]\r\n%s=%s\r\n", app, key, value);
    fclose(f);
    if (lines) free_lines(lines, count);
    give_back((char *)app);
    give_back((char *)key);
    give_back((char *)value);
    give_back((char *)file);
    return 1;
}

int SetForegroundWindow(void *hwnd) { return 1; }

int GetWindowLong(void *hwnd, int index) { return 0; }

int SetWindowLong(void *hwnd, int index, void *value) { return 0; }
