/* Stand-in for the two INI-file functions of Windows' kernel32.dll that modINI declares,
 * GetPrivateProfileStringW and WritePrivateProfileStringW. The program's build compiles it to
 * libkernel32.so beside the exe, where Mono finds it. Mono passes each string as UTF-8 and the
 * file path with backslashes. Sections and keys match without regard to case. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define MAX_LINES 4096

static int nLines;
static char *lines[MAX_LINES];

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Reads the file into lines[], which stay as they are in the file but for the line break. */
static void load(const char *winPath, char *path)
{
    FILE *f;
    char buf[4096], *c;
    snprintf(path, 4096, "%s", winPath);
    for (c = path; *c; c++) if (*c == '\\') *c = '/';
    nLines = 0;
    if (!(f = fopen(path, "r"))) return;
    while (nLines < MAX_LINES && fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        lines[nLines++] = strdup(buf);
    }
    fclose(f);
}

static void unload(void)
{
    while (nLines > 0) free(lines[--nLines]);
}

/* Finds the section's header line, or -1. */
static int findSection(const char *section)
{
    char tmp[4096], *s;
    for (int i = 0; i < nLines; i++) {
        snprintf(tmp, sizeof tmp, "%s", lines[i]);
        s = trim(tmp);
        if (*s == '[' && s[strlen(s) - 1] == ']') {
            s[strlen(s) - 1] = 0;
            if (strcasecmp(trim(s + 1), section) == 0) return i;
        }
    }
    return -1;
}

/* Finds the key's line in the section that starts after line head, or -1; *end is the line
 * after the section's last entry. The value is copied to value when it is not NULL. */
static int findKey(int head, const char *key, int *end, char *value)
{
    char tmp[4096], *s, *eq;
    *end = head + 1;
    for (int i = head + 1; i < nLines; i++) {
        snprintf(tmp, sizeof tmp, "%s", lines[i]);
        s = trim(tmp);
        if (*s == '[') break;
        if (*s == 0) continue;
        *end = i + 1;
        if ((eq = strchr(s, '=')) == NULL) continue;
        *eq = 0;
        if (strcasecmp(trim(s), key) == 0) {
            if (value) snprintf(value, 4096, "%s", trim(eq + 1));
            return i;
        }
    }
    return -1;
}

int GetPrivateProfileStringW(const char *section, const char *key, const char *def,
                             char *result, int size, const char *file)
{
    char path[4096], value[4096];
    int head, end, chars = 0, n = 0;
    load(file, path);
    snprintf(value, sizeof value, "%s", def ? def : "");
    if ((head = findSection(section)) >= 0) findKey(head, key, &end, value);
    unload();
    if (size <= 0) return 0;
    /* Copies whole UTF-8 characters that fit and returns how many characters it copied. */
    for (const char *c = value; *c; c++) {
        if (((unsigned char)*c & 0xC0) != 0x80) {
            int len = 1;
            while ((c[len] & 0xC0) == 0x80) len++;
            if (n + len > size - 1) break;
            chars++;
        }
        result[n++] = *c;
    }
    result[n] = 0;
    return chars;
}

int WritePrivateProfileStringW(const char *section, const char *key, const char *value,
                               const char *file)
{
    char path[4096], entry[4096];
    int head, end, at, ok = 0;
    FILE *f;
    load(file, path);
    if ((head = findSection(section)) < 0 && nLines < MAX_LINES) {
        snprintf(entry, sizeof entry, "[%s]", section);
        lines[head = nLines++] = strdup(entry);
    }
    snprintf(entry, sizeof entry, "%s=%s", key, value ? value : "");
    if ((at = findKey(head, key, &end, NULL)) >= 0) {
        free(lines[at]);
        lines[at] = strdup(entry);
    } else if (head >= 0 && nLines < MAX_LINES) {
        memmove(lines + end + 1, lines + end, (nLines - end) * sizeof *lines);
        lines[end] = strdup(entry);
        nLines++;
    }
    if ((f = fopen(path, "w")) != NULL) {
        for (int i = 0; i < nLines; i++) fprintf(f, "%s\n", lines[i]);
        ok = fclose(f) == 0;
    }
    unload();
    return ok;
}
