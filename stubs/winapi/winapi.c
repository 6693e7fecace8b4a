/*
 * Stand-in for the Windows API calls of LlamadasAPI32.vb (user32, kernel32) on Mono, where those
 * DLLs do not exist. Built with gcc as libwinapi.so; App.config maps the DLL names to it.
 * Only the functions a job calls: there are no global hotkeys and no other windows to raise here,
 * so RegisterHotKey, UnregisterHotKey and SetForegroundWindow just report success; Sleep and
 * GetPrivateProfileStringA do the real work.
 */
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <time.h>

int RegisterHotKey(void *hwnd, int id, int modifiers, int vk) { return 1; }

int UnregisterHotKey(void *hwnd, int id) { return 1; }

int SetForegroundWindow(void *hwnd) { return 1; }

void Sleep(int milliseconds)
{
    struct timespec t = { milliseconds / 1000, (long)(milliseconds % 1000) * 1000000L };
    nanosleep(&t, NULL);
}

/* Trims white space at both ends, in place; returns the start. */
static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = '\0';
    return s;
}

/* Copies at most size - 1 characters and the terminating null; returns the count copied. */
static int copy_out(char *dest, int size, const char *src)
{
    int n = (int)strlen(src);
    if (size <= 0) return 0;
    if (n > size - 1) n = size - 1;
    memcpy(dest, src, n);
    dest[n] = '\0';
    return n;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *returned, int size, const char *file)
{
    char line[65536], fallback[65536];
    int in_section = 0;
    FILE *f = file ? fopen(file, "r") : NULL;

    snprintf(fallback, sizeof fallback, "%s", def ? def : "");
    if (f) {
        while (fgets(line, sizeof line, f)) {
            char *s = trim(line), *eq, *value;
            size_t len;
            if (*s == ';' || *s == '\0') continue;
            if (*s == '[') {
                char *close = strchr(s, ']');
                if (close) *close = '\0';
                in_section = section && strcasecmp(trim(s + 1), section) == 0;
                continue;
            }
            if (!in_section || !(eq = strchr(s, '='))) continue;
            *eq = '\0';
            if (!key || strcasecmp(trim(s), key) != 0) continue;
            value = trim(eq + 1);
            len = strlen(value);
            if (len >= 2 && (value[0] == '"' || value[0] == '\'') && value[len - 1] == value[0]) {
                value[len - 1] = '\0';
                value++;
            }
            fclose(f);
            return copy_out(returned, size, value);
        }
        fclose(f);
    }
    return copy_out(returned, size, trim(fallback));
}
