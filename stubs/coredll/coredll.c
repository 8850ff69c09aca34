/* Stand-in for coredll.dll, the core DLL of the Windows Mobile phone, which this machine lacks:
 * only the entry points that Slider calls, with strings arriving as UTF-8. The one window is the
 * phone's taskbar, class "HHTaskBar", whose changes are printed to stderr. The registry is a text
 * file in Windows .reg format whose path is in COREDLL_REGISTRY, read again at each RegOpenKeyEx. */
#include <iconv.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define TASKBAR ((void *)1)
#define APPLICATION_WINDOW ((void *)2)
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_INVALID_HANDLE 6
#define ERROR_MORE_DATA 234
#define REG_SZ 1
#define REG_DWORD 4
#define MAX_KEYS 16

static int taskbar_shown = 1, taskbar_enabled = 1;
static char *opened[MAX_KEYS]; /* each open key: the lines of its section in the file */

void *FindWindow(const char *class_name, const char *window_name)
{
    return class_name && strcmp(class_name, "HHTaskBar") == 0 ? TASKBAR : NULL;
}

/* As on Windows, returns whether the window was shown before. */
intptr_t ShowWindow(void *hwnd, int show)
{
    int was_shown = taskbar_shown;
    if (hwnd != TASKBAR)
        return 0;
    taskbar_shown = show != 0;
    fprintf(stderr, "coredll: HHTaskBar %s\n", taskbar_shown ? "shown" : "hidden");
    return was_shown;
}

/* As on Windows, returns whether the window was disabled before. */
int EnableWindow(void *hwnd, int enable)
{
    int was_disabled = !taskbar_enabled;
    if (hwnd != TASKBAR)
        return 0;
    taskbar_enabled = enable != 0;
    fprintf(stderr, "coredll: HHTaskBar %s\n", taskbar_enabled ? "enabled" : "disabled");
    return was_disabled;
}

void *GetCapture(void)
{
    return APPLICATION_WINDOW;
}

int SetWindowPos(void *hwnd, int insert_after, int x, int y, int width, int height, int flags)
{
    fprintf(stderr, "coredll: SetWindowPos %d,%d,%d,%d\n", x, y, width, height);
    return 1;
}

static char *next_line(char *line)
{
    char *end = strchr(line, '\n');
    return end ? end + 1 : NULL;
}

/* Copies the .reg string that starts after an opening quote into out, undoing \" and \\;
 * returns what follows the closing quote. */
static char *unquote(char *s, char *out, size_t size)
{
    size_t n = 0;
    for (; *s && *s != '"'; s++) {
        if (*s == '\\' && s[1])
            s++;
        if (n + 1 < size)
            out[n++] = *s;
    }
    out[n] = 0;
    return *s ? s + 1 : s;
}

int RegOpenKeyEx(unsigned int root, const char *sub_key, int options, int access, int *result)
{
    static const char *roots[] = {"HKEY_CLASSES_ROOT", "HKEY_CURRENT_USER", "HKEY_LOCAL_MACHINE", "HKEY_USERS"};
    const char *path = getenv("COREDLL_REGISTRY");
    char header[1024], *text = NULL, *line;
    FILE *file = path ? fopen(path, "rb") : NULL;
    long length;
    int slot;
    if (file) {
        fseek(file, 0, SEEK_END);
        length = ftell(file);
        text = malloc(length + 1);
        rewind(file);
        text[fread(text, 1, length, file)] = 0;
        fclose(file);
    }
    if (!text || root - 0x80000000u > 3)
        return free(text), ERROR_FILE_NOT_FOUND;
    snprintf(header, sizeof header, "[%s\\%s]", roots[root - 0x80000000u], sub_key);
    for (line = text; line; line = next_line(line)) {
        if (strncasecmp(line, header, strlen(header)) != 0)
            continue;
        for (slot = 0; slot < MAX_KEYS && opened[slot]; slot++)
            ;
        if (slot == MAX_KEYS)
            break;
        line = next_line(line);
        memmove(text, line ? line : "", line ? strlen(line) + 1 : 1);
        opened[slot] = text;
        *result = slot + 1;
        return 0;
    }
    free(text);
    return ERROR_FILE_NOT_FOUND;
}

/* A string comes back as UTF-16LE with its terminating NUL, a dword as 4 bytes little-endian;
 * with no buffer only the size is written. */
int RegQueryValueEx(int key, const char *value_name, int reserved, int *type, unsigned char *data, int *size)
{
    char name[256], value[1024], *line, *rest, *in, *out;
    unsigned char bytes[2050];
    size_t in_left, out_left;
    unsigned int dword;
    iconv_t utf16;
    int length;
    if (key < 1 || key > MAX_KEYS || !opened[key - 1])
        return ERROR_INVALID_HANDLE;
    for (line = opened[key - 1]; line && *line != '['; line = next_line(line)) {
        if (*line != '"')
            continue;
        rest = unquote(line + 1, name, sizeof name);
        if (strcasecmp(name, value_name) != 0 || *rest++ != '=')
            continue;
        if (*rest == '"') {
            unquote(rest + 1, value, sizeof value);
            in = value, in_left = strlen(value);
            out = (char *)bytes, out_left = sizeof bytes - 2;
            utf16 = iconv_open("UTF-16LE", "UTF-8");
            iconv(utf16, &in, &in_left, &out, &out_left);
            iconv_close(utf16);
            *out++ = 0, *out++ = 0;
            length = out - (char *)bytes;
            *type = REG_SZ;
        } else if (strncasecmp(rest, "dword:", 6) == 0) {
            dword = strtoul(rest + 6, NULL, 16);
            bytes[0] = dword, bytes[1] = dword >> 8, bytes[2] = dword >> 16, bytes[3] = dword >> 24;
            length = 4;
            *type = REG_DWORD;
        } else {
            continue;
        }
        if (data && *size < length) {
            *size = length;
            return ERROR_MORE_DATA;
        }
        if (data)
            memcpy(data, bytes, length);
        *size = length;
        return 0;
    }
    return ERROR_FILE_NOT_FOUND;
}

int RegCloseKey(int key)
{
    if (key < 1 || key > MAX_KEYS || !opened[key - 1])
        return ERROR_INVALID_HANDLE;
    free(opened[key - 1]);
    opened[key - 1] = NULL;
    return 0;
}
