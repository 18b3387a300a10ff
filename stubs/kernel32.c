/* Stand-in for GetPrivateProfileStringA of Windows' KERNEL32.DLL, which Mono can't load here
   (UpicNotepadOffice.dll.config maps KERNEL32.DLL to this library). Reads one key of one section
   of an INI file: section and key names match case-insensitively, blanks around keys and values
   are trimmed, and the value, or the default when the file, the section or the key is missing,
   is copied into the buffer up to size-1 bytes and ended with NUL. Returns the count copied.
   The file is opened by the path exactly as given; text is UTF-8, as Mono passes the strings. */
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>

static char *trim(char *text) {
    char *end;
    while (isspace((unsigned char)*text)) text++;
    end = text + strlen(text);
    while (end > text && isspace((unsigned char)end[-1])) end--;
    *end = '\0';
    return text;
}

static unsigned copy_out(const char *value, char *buffer, unsigned size) {
    size_t count = strlen(value);
    if (size == 0) return 0;
    if (count > size - 1) count = size - 1;
    memcpy(buffer, value, count);
    buffer[count] = '\0';
    return (unsigned)count;
}

unsigned GetPrivateProfileStringA(const char *section, const char *key, const char *fallback,
                                  char *buffer, unsigned size, const char *file) {
    char line[4096], *text, *mark;
    int in_section = 0;
    FILE *ini = fopen(file, "r");
    if (ini != NULL) {
        while (fgets(line, sizeof line, ini) != NULL) {
            text = trim(line);
            if (*text == '[') {
                if ((mark = strchr(text, ']')) != NULL) *mark = '\0';
                in_section = strcasecmp(trim(text + 1), section) == 0;
            } else if (in_section && (mark = strchr(text, '=')) != NULL) {
                *mark = '\0';
                if (strcasecmp(trim(text), key) == 0) {
                    fclose(ini);
                    return copy_out(trim(mark + 1), buffer, size);
                }
            }
        }
        fclose(ini);
    }
    return copy_out(fallback != NULL ? fallback : "", buffer, size);
}
