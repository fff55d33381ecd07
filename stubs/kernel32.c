/* Stand-in for kernel32's GetPrivateProfileStringA (Windows only): reads the value of a key in a
   section of an INI file, where a backslash in the path is a separator as on Windows. Copies at
   most nSize - 1 characters and a NUL and returns the length; the default when the key is missing. */
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *trim(char *text)
{
    char *end;
    while (isspace((unsigned char)*text))
        text++;
    end = text + strlen(text);
    while (end > text && isspace((unsigned char)end[-1]))
        *--end = '\0';
    return text;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *fallback,
                             char *result, int size, const char *file_name)
{
    char path[4096], line[1024], *text, *equals;
    const char *value = fallback ? fallback : "";
    char found[1024];
    int in_section = 0, length;
    FILE *file;

    snprintf(path, sizeof path, "%s", file_name);
    for (text = path; *text; text++)
        if (*text == '\\')
            *text = '/';
    file = fopen(path, "r");
    while (file && fgets(line, sizeof line, file)) {
        text = trim(line);
        if (*text == '[') {
            char *close = strchr(text, ']');
            if (close)
                *close = '\0';
            in_section = strcasecmp(trim(text + 1), section) == 0;
        } else if (in_section && (equals = strchr(text, '=')) != NULL) {
            *equals = '\0';
            if (strcasecmp(trim(text), key) == 0) {
                snprintf(found, sizeof found, "%s", trim(equals + 1));
                value = found;
                break;
            }
        }
    }
    if (file)
        fclose(file);
    if (size <= 0)
        return 0;
    length = (int)strlen(value);
    if (length > size - 1)
        length = size - 1;
    memcpy(result, value, length);
    result[length] = '\0';
    return length;
}
