/* Stands in for the Windows kernel32 function GetPrivateProfileStringA (the INI-file API) under
   Mono on Linux. HITProject.dll.config maps the "kernel32" import of HIT.Project's
   HitFileXmlConverter to this library, so old INI-style .HIT files can be read.
   Lookup follows the Windows rules: section and key names are matched without regard to case,
   the value is the text after the first '=' with surrounding blanks and one pair of enclosing
   quotes removed, and a missing file, section or key gives the default. The result is cut to
   size - 1 characters and zero-terminated; the return value is the number of characters copied. */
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
            return copy_out(value, buffer, size);
        }
    }
    fclose(file);
    return copy_out(def, buffer, size);
}
