/* Stand-in for the Windows INI functions that the add-in imports from "kernel32":
 * GetPrivateProfileString, WritePrivateProfileString and GetPrivateProfileSectionNames.
 * Windows rules: sections and keys match case-insensitively, a write creates the key, its section
 * or the file (not the folder), a backslash in a path is a folder separator, and a read returns the
 * count of characters copied, or 0 when the key is absent. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

typedef struct { char **lines; int count; } IniFile;

static char *unix_path(const char *path) {
    char *p = strdup(path), *c;
    for (c = p; *c; c++) if (*c == '\\') *c = '/';
    return p;
}

static char *trim(char *s) {
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = 0;
    return s;
}

static void read_ini(const char *path, IniFile *ini) {
    char buffer[4096], *p = unix_path(path);
    FILE *f = fopen(p, "r");
    ini->lines = NULL; ini->count = 0;
    free(p);
    if (!f) return;
    while (fgets(buffer, sizeof buffer, f)) {
        buffer[strcspn(buffer, "\r\n")] = 0;
        ini->lines = realloc(ini->lines, sizeof(char *) * (ini->count + 1));
        ini->lines[ini->count++] = strdup(buffer);
    }
    fclose(f);
}

static void free_ini(IniFile *ini) {
    int i;
    for (i = 0; i < ini->count; i++) free(ini->lines[i]);
    free(ini->lines);
}

/* The section name of a "[name]" line, copied into name; 0 for any other line. */
static int section_of(const char *line, char *name, size_t size) {
    char copy[4096], *t, *end;
    strncpy(copy, line, sizeof copy - 1); copy[sizeof copy - 1] = 0;
    t = trim(copy);
    if (*t != '[' || !(end = strchr(t, ']'))) return 0;
    *end = 0;
    strncpy(name, trim(t + 1), size - 1); name[size - 1] = 0;
    return 1;
}

/* The value of a "key=value" line when its key matches, else NULL; value points into buffer. */
static char *value_of(const char *line, const char *key, char *buffer, size_t size) {
    char *eq;
    strncpy(buffer, line, size - 1); buffer[size - 1] = 0;
    if (!(eq = strchr(buffer, '='))) return NULL;
    *eq = 0;
    if (strcasecmp(trim(buffer), key) != 0) return NULL;
    return trim(eq + 1);
}

/* Index of the "[section]" line, or -1. */
static int find_section(IniFile *ini, const char *section) {
    char name[4096];
    int i;
    for (i = 0; i < ini->count; i++)
        if (section_of(ini->lines[i], name, sizeof name) && strcasecmp(name, section) == 0) return i;
    return -1;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def, char *ret, int size, const char *path) {
    IniFile ini;
    char buffer[4096], name[4096], *value = NULL;
    int i, start, copied = 0;
    if (size <= 0) return 0;
    strncpy(ret, def ? def : "", size - 1); ret[size - 1] = 0;
    read_ini(path, &ini);
    start = find_section(&ini, section);
    for (i = start + 1; start >= 0 && i < ini.count && !section_of(ini.lines[i], name, sizeof name); i++)
        if ((value = value_of(ini.lines[i], key, buffer, sizeof buffer))) break;
    if (value) {
        strncpy(ret, value, size - 1); ret[size - 1] = 0;
        copied = (int)strlen(ret);
    }
    free_ini(&ini);
    return copied;
}

int WritePrivateProfileString(const char *section, const char *key, const char *value, const char *path) {
    IniFile ini;
    char buffer[4096], name[4096], *p;
    int i, start, at = -1, end;
    FILE *f;
    read_ini(path, &ini);
    start = find_section(&ini, section);
    if (start < 0) {
        ini.lines = realloc(ini.lines, sizeof(char *) * (ini.count + 1));
        snprintf(buffer, sizeof buffer, "[%s]", section);
        ini.lines[ini.count++] = strdup(buffer);
        start = ini.count - 1;
    }
    for (end = start + 1; end < ini.count && !section_of(ini.lines[end], name, sizeof name); end++)
        if (value_of(ini.lines[end], key, buffer, sizeof buffer)) at = end;
    snprintf(buffer, sizeof buffer, "%s=%s", key, value ? value : "");
    if (at >= 0) {
        free(ini.lines[at]);
        ini.lines[at] = strdup(buffer);
    } else {
        while (end > start + 1 && trim(strcpy(name, ini.lines[end - 1]))[0] == 0) end--;
        ini.lines = realloc(ini.lines, sizeof(char *) * (ini.count + 1));
        memmove(ini.lines + end + 1, ini.lines + end, sizeof(char *) * (ini.count - end));
        ini.lines[end] = strdup(buffer);
        ini.count++;
    }
    p = unix_path(path);
    f = fopen(p, "w");
    free(p);
    if (f) {
        for (i = 0; i < ini.count; i++) fprintf(f, "%s\r\n", ini.lines[i]);
        fclose(f);
    }
    free_ini(&ini);
    return f != NULL;
}

/* The section names, each ended by a null character, the list ended by one more. */
int GetPrivateProfileSectionNames(char *ret, int size, const char *path) {
    IniFile ini;
    char name[4096];
    int i, used = 0, length;
    if (size < 2) return 0;
    read_ini(path, &ini);
    for (i = 0; i < ini.count; i++) {
        if (!section_of(ini.lines[i], name, sizeof name)) continue;
        length = (int)strlen(name);
        if (used + length + 2 > size) break;
        memcpy(ret + used, name, length + 1);
        used += length + 1;
    }
    ret[used] = 0;
    free_ini(&ini);
    return used;
}
