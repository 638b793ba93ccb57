/* Stands in for the Windows kernel32 function GetPrivateProfileStringA (the INI-file API) under
   Mono on Linux. HITProject.dll.config maps the "kernel32" import of HIT.Project's
   HitFileXmlConverter to this library, so old INI-style .HIT files can be read.
   Lookup follows the Windows rules: section and key names are matched without regard to case,
   the value is the text after the first '=' with surrounding blanks and one pair of enclosing
   quotes removed, and a missing file, section or key gives the default. The files are ANSI
   (Windows-1252) text, while Mono marshals the caller's ANSI strings as UTF-8: a value read from
   the file is handed back in UTF-8 (the default comes from the caller, already UTF-8). The result
   is cut to size - 1 bytes without splitting a character and zero-terminated; the return value
   is the number of characters copied. */
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) end--;
    *end = '\0';
    return s;
}

static int copy_out(const char *value, char *buffer, int size)
{
    int n;
    if (size <= 0) return 0;
    n = (int)strlen(value);
    if (n > size - 1) n = size - 1;
    memcpy(buffer, value, (size_t)n);
    buffer[n] = '\0';
    return n;
}

/* Windows-1252 bytes 0x80-0x9F; the rest of the code page is Latin-1. */
static const unsigned short cp1252[32] = {
    0x20AC, 0x81, 0x201A, 0x0192, 0x201E, 0x2026, 0x2020, 0x2021, 0x02C6, 0x2030, 0x0160, 0x2039, 0x0152, 0x8D, 0x017D, 0x8F,
    0x90, 0x2018, 0x2019, 0x201C, 0x201D, 0x2022, 0x2013, 0x2014, 0x02DC, 0x2122, 0x0161, 0x203A, 0x0153, 0x9D, 0x017E, 0x0178};

static int copy_ansi_out(const char *value, char *buffer, int size)
{
    int n = 0, chars = 0;
    if (size <= 0) return 0;
    for (; *value != '\0'; value++, chars++) {
        unsigned c = (unsigned char)*value;
        if (c >= 0x80 && c < 0xA0) c = cp1252[c - 0x80];
        if (n + (c < 0x80 ? 1 : c < 0x800 ? 2 : 3) > size - 1) break;
        if (c < 0x80) buffer[n++] = (char)c;
        else if (c < 0x800) { buffer[n++] = (char)(0xC0 | c >> 6); buffer[n++] = (char)(0x80 | (c & 0x3F)); }
        else { buffer[n++] = (char)(0xE0 | c >> 12); buffer[n++] = (char)(0x80 | (c >> 6 & 0x3F)); buffer[n++] = (char)(0x80 | (c & 0x3F)); }
    }
    buffer[n] = '\0';
    return chars;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *fileName)
{
    char line[4096];
    int inSection = 0;
    FILE *file;
    if (def == NULL) def = "";
    if (section == NULL || key == NULL || fileName == NULL) return copy_out(def, buffer, size);
    file = fopen(fileName, "r");
    if (file == NULL) return copy_out(def, buffer, size);
    while (fgets(line, sizeof line, file) != NULL) {
        char *text = trim(line), *eq;
        if (*text == '[') {
            char *close = strchr(text, ']');
            if (close != NULL) *close = '\0';
            inSection = strcasecmp(trim(text + 1), section) == 0;
            continue;
        }
        if (!inSection || *text == ';' || (eq = strchr(text, '=')) == NULL) continue;
        *eq = '\0';
        if (strcasecmp(trim(text), key) == 0) {
            char *value = trim(eq + 1);
            size_t n = strlen(value);
            if (n >= 2 && (value[0] == '"' || value[0] == '\'') && value[n - 1] == value[0]) {
                value[n - 1] = '\0';
                value++;
            }
            fclose(file);
            return copy_ansi_out(value, buffer, size);
        }
    }
    fclose(file);
    return copy_out(def, buffer, size);
}
