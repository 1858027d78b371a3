/*
 * Stand-in for kernel32's INI calls (GetPrivateProfileStringA, WritePrivateProfileStringA), which
 * SetNTService's Declares reach under Mono as libkernel32.so. Only these two functions, doing the
 * real INI work on text files: section and key names match without regard to case, and a "\" in
 * a path is a folder separator. Built and installed by .ci/setup.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* The path with each "\" turned into "/"; the caller frees it. */
static char *unix_path(const char *path)
{
    char *p = strdup(path);
    for (char *c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

/* The whole file as one NUL-terminated string, or NULL when it can't be read. */
static char *read_file(const char *path)
{
    char *name = unix_path(path);
    FILE *f = fopen(name, "rb");
    free(name);
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    rewind(f);
    char *text = malloc(size + 1);
    text[fread(text, 1, size, f)] = '\0';
    fclose(f);
    return text;
}

/* Whether the line [start, end) holds text ("[" for a section, else a key) equal to name. */
static int names(const char *start, const char *end, const char *name, char open, char close)
{
    while (start < end && (*start == ' ' || *start == '\t'))
        start++;
    if (open) {
        if (start == end || *start != open)
            return 0;
        start++;
    }
    const char *stop = memchr(start, close, end - start);
    if (!stop)
        return 0;
    while (stop > start && (stop[-1] == ' ' || stop[-1] == '\t'))
        stop--;
    return (size_t)(stop - start) == strlen(name) && strncasecmp(start, name, stop - start) == 0;
}

/* The end of the line that starts at p, before its "\r\n" or "\n". */
static const char *line_end(const char *p)
{
    const char *end = p + strcspn(p, "\n");
    return end > p && end[-1] == '\r' ? end - 1 : end;
}

/* Whether the line that starts at p holds nothing but white space. */
static int blank(const char *p)
{
    p += strspn(p, " \t\r");
    return *p == '\n' || *p == '\0';
}

/* The next line after p. */
static const char *next_line(const char *p)
{
    p += strcspn(p, "\n");
    return *p ? p + 1 : p;
}

/*
 * Finds section and key in text. *body is where the section's lines start (NULL when the section
 * is missing), *after where the next section starts, *line the key's line (NULL when missing).
 */
static void find(const char *text, const char *section, const char *key,
                 const char **body, const char **after, const char **line)
{
    *body = *after = *line = NULL;
    for (const char *p = text; *p; p = next_line(p)) {
        const char *end = line_end(p);
        const char *q = p + strspn(p, " \t");
        if (*q == '[') {
            if (*body) {
                *after = p;
                return;
            }
            if (names(p, end, section, '[', ']'))
                *body = next_line(p);
        } else if (*body && !*line && names(p, end, key, 0, '=')) {
            *line = p;
        }
    }
    if (*body)
        *after = text + strlen(text);
}

/* The number of characters the program sees in the UTF-8 text s of n bytes. */
static int characters(const char *s, int n)
{
    int count = 0;
    for (int i = 0; i < n; i++) {
        unsigned char c = s[i];
        if ((c & 0xC0) != 0x80)
            count += c >= 0xF0 ? 2 : 1;
    }
    return count;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *deflt,
                             char *buffer, int size, const char *file)
{
    const char *value = deflt ? deflt : "";
    int length = strlen(value);
    char *text = read_file(file);
    const char *body, *after, *line;
    if (text) {
        find(text, section, key, &body, &after, &line);
        if (line) {
            value = strchr(line, '=') + 1;
            value += strspn(value, " \t");
            const char *end = line_end(value);
            while (end > value && (end[-1] == ' ' || end[-1] == '\t'))
                end--;
            length = end - value;
        }
    }
    if (size <= 0) {
        free(text);
        return 0;
    }
    if (length > size - 1)
        length = size - 1;
    memcpy(buffer, value, length);
    buffer[length] = '\0';
    free(text);
    return characters(buffer, length);
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char *text = read_file(file);
    if (!text)
        text = strdup("");
    const char *body, *after, *line;
    find(text, section, key, &body, &after, &line);

    char *name = unix_path(file);
    FILE *f = fopen(name, "wb");
    free(name);
    if (!f) {
        free(text);
        return 0;
    }
    if (line) {
        fwrite(text, 1, line - text, f);
        fprintf(f, "%s=%s", key, value);
        fputs(line_end(line), f);
    } else if (body) {
        /* After the section's last line that holds anything. */
        const char *at = body;
        for (const char *p = body; p < after; p = next_line(p))
            if (!blank(p))
                at = next_line(p);
        fwrite(text, 1, at - text, f);
        if (at > text && at[-1] != '\n')
            fputs("\r\n", f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(at, f);
    } else {
        fputs(text, f);
        size_t n = strlen(text);
        if (n && text[n - 1] != '\n')
            fputs("\r\n", f);
        fprintf(f, "[%s]\r\n%s=%s\r\n", section, key, value);
    }
    free(text);
    return fclose(f) == 0;
}
