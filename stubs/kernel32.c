/*
 * kernel32 stand-in: a small working replacement for the four Windows kernel32 functions that
 * PrireZo calls (GetPrivateProfileString, GetPrivateProfileInt, WritePrivateProfileString,
 * GetSystemTime), so the program runs under Mono where no Windows DLL exists. Built by
 * src/PrireZo.vbproj as libkernel32.so beside the assembly; Mono passes the strings as UTF-8.
 *
 * INI files are read and written as Windows does: section and key names are matched without
 * regard to case, values are trimmed, the default is returned when the key is absent, and a write
 * creates the file, the section or the key as needed. Backslashes in a path are folder separators.
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

typedef struct {
    unsigned short wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds;
} SYSTEMTIME;

/* The file's lines, each without its line ending. */
typedef struct {
    char **lines;
    int count;
    const char *eol;
} IniFile;

static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) e--;
    *e = '\0';
    return s;
}

static int ini_load(const char *path, IniFile *ini)
{
    char *file = unix_path(path), *text, *line, *next;
    FILE *f = fopen(file, "rb");
    long size;
    ini->lines = NULL;
    ini->count = 0;
    ini->eol = "\r\n";
    free(file);
    if (!f) return 0;
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    fseek(f, 0, SEEK_SET);
    text = malloc(size + 1);
    size = (long)fread(text, 1, size, f);
    fclose(f);
    text[size] = '\0';
    if (size > 0 && !strstr(text, "\r\n") && strchr(text, '\n')) ini->eol = "\n";
    ini->lines = malloc(sizeof(char *) * (size + 2));
    for (line = text; *line; line = next) {
        next = strchr(line, '\n');
        if (next) *next++ = '\0'; else next = line + strlen(line);
        if (*line && line[strlen(line) - 1] == '\r') line[strlen(line) - 1] = '\0';
        ini->lines[ini->count++] = strdup(line);
    }
    free(text);
    return 1;
}

static void ini_free(IniFile *ini)
{
    int i;
    for (i = 0; i < ini->count; i++) free(ini->lines[i]);
    free(ini->lines);
}

/* Index of the line "[section]", or -1. */
static int find_section(IniFile *ini, const char *section)
{
    int i;
    for (i = 0; i < ini->count; i++) {
        char *copy = strdup(ini->lines[i]), *t = trim(copy), *close;
        int found = 0;
        if (*t == '[' && (close = strchr(t, ']')) != NULL) {
            *close = '\0';
            found = strcasecmp(trim(t + 1), section) == 0;
        }
        free(copy);
        if (found) return i;
    }
    return -1;
}

/* Index of the key's line within the section that starts at line sec, or -1; *end gets the
 * index just past the section's last non-blank line. */
static int find_key(IniFile *ini, int sec, const char *key, int *end)
{
    int i, last = sec;
    for (i = sec + 1; i < ini->count; i++) {
        char *copy = strdup(ini->lines[i]), *t = trim(copy), *eq;
        int found = 0, header = (*t == '[');
        if (!header && *t) {
            last = i;
            if ((eq = strchr(t, '=')) != NULL) {
                *eq = '\0';
                found = strcasecmp(trim(t), key) == 0;
            }
        }
        free(copy);
        if (header) break;
        if (found) return i;
    }
    *end = last + 1;
    return -1;
}

/* The trimmed value of section/key, newly allocated, or NULL when the key is absent. */
static char *ini_value(const char *section, const char *key, const char *path)
{
    IniFile ini;
    char *value = NULL;
    int sec, line, end;
    if (!section || !key || !path || !ini_load(path, &ini)) return NULL;
    sec = find_section(&ini, section);
    if (sec >= 0 && (line = find_key(&ini, sec, key, &end)) >= 0) {
        char *copy = strdup(ini.lines[line]);
        value = strdup(trim(strchr(copy, '=') + 1));
        free(copy);
    }
    ini_free(&ini);
    return value;
}

unsigned int GetPrivateProfileString(const char *section, const char *key, const char *def,
                                     char *buffer, unsigned int size, const char *path)
{
    char *value = ini_value(section, key, path), *copy;
    const char *result;
    unsigned int len;
    if (!buffer || size == 0) {
        free(value);
        return 0;
    }
    copy = strdup(def ? def : "");
    result = value ? value : trim(copy);
    len = (unsigned int)strlen(result);
    if (len > size - 1) len = size - 1;
    memcpy(buffer, result, len);
    buffer[len] = '\0';
    free(value);
    free(copy);
    return len;
}

unsigned int GetPrivateProfileInt(const char *section, const char *key, int def, const char *path)
{
    char *value = ini_value(section, key, path);
    int result = def;
    if (value) {
        result = (int)strtol(value, NULL, 10);
        free(value);
    }
    return (unsigned int)result;
}

int WritePrivateProfileString(const char *section, const char *key, const char *value,
                              const char *path)
{
    IniFile ini;
    char *file, *entry;
    FILE *f;
    int sec, line, end = 0, i;
    if (!section || !key || !value || !path) return 0;
    ini_load(path, &ini);
    ini.lines = realloc(ini.lines, sizeof(char *) * (ini.count + 2));
    entry = malloc(strlen(key) + strlen(value) + 2);
    sprintf(entry, "%s=%s", key, value);
    sec = find_section(&ini, section);
    if (sec < 0) {
        char *header = malloc(strlen(section) + 3);
        sprintf(header, "[%s]", section);
        ini.lines[ini.count++] = header;
        ini.lines[ini.count++] = entry;
    } else if ((line = find_key(&ini, sec, key, &end)) >= 0) {
        free(ini.lines[line]);
        ini.lines[line] = entry;
    } else {
        memmove(&ini.lines[end + 1], &ini.lines[end], sizeof(char *) * (ini.count - end));
        ini.lines[end] = entry;
        ini.count++;
    }
    file = unix_path(path);
    f = fopen(file, "wb");
    free(file);
    if (f) {
        for (i = 0; i < ini.count; i++) fprintf(f, "%s%s", ini.lines[i], ini.eol);
        fclose(f);
    }
    ini_free(&ini);
    return f != NULL;
}

void GetSystemTime(SYSTEMTIME *st)
{
    struct timespec now;
    struct tm utc;
    clock_gettime(CLOCK_REALTIME, &now);
    gmtime_r(&now.tv_sec, &utc);
    st->wYear = (unsigned short)(utc.tm_year + 1900);
    st->wMonth = (unsigned short)(utc.tm_mon + 1);
    st->wDayOfWeek = (unsigned short)utc.tm_wday;
    st->wDay = (unsigned short)utc.tm_mday;
    st->wHour = (unsigned short)utc.tm_hour;
    st->wMinute = (unsigned short)utc.tm_min;
    st->wSecond = (unsigned short)utc.tm_sec;
    st->wMilliseconds = (unsigned short)(now.tv_nsec / 1000000);
}
