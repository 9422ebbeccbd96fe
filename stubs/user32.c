/* Stand-in for the Windows user32.dll, not part of WoWAMP: only the calls that WoWAMP declares.
   Mono loads it as libuser32.so. The one window it knows is the Winamp stand-in (winamp.c),
   reached over a Unix socket; messages go to it and its answers come back. */
#include <string.h>
#include <unistd.h>
#include <sys/socket.h>
#include <sys/un.h>
#include "winamp.h"

static int connect_winamp(void)
{
    struct sockaddr_un addr = { .sun_family = AF_UNIX };
    int fd = socket(AF_UNIX, SOCK_STREAM, 0);
    strncpy(addr.sun_path, WINAMP_SOCKET, sizeof addr.sun_path - 1);
    if (fd >= 0 && connect(fd, (struct sockaddr *)&addr, sizeof addr) == 0)
        return fd;
    if (fd >= 0)
        close(fd);
    return -1;
}

static int read_all(int fd, void *buf, int len)
{
    int got = 0, n;
    while (got < len && (n = read(fd, (char *)buf + got, len - got)) > 0)
        got += n;
    return got == len;
}

/* Sends one message and returns the stand-in's answer; text, if given, receives its text. */
static int ask(int msg, int wparam, int lparam, int dwdata, const char *data, int len, char *text, int cch)
{
    struct winamp_request req = { msg, wparam, lparam, dwdata, len };
    struct winamp_answer ans = { 0, 0 };
    char reply[1024];
    int fd = connect_winamp();
    if (fd < 0)
        return 0;
    if (write(fd, &req, sizeof req) == sizeof req && (len == 0 || write(fd, data, len) == len)
        && read_all(fd, &ans, sizeof ans) && ans.len >= 0 && ans.len < (int)sizeof reply
        && read_all(fd, reply, ans.len) && text && cch > 0) {
        if (ans.len >= cch)
            ans.len = cch - 1;
        memcpy(text, reply, ans.len);
        text[ans.len] = 0;
        ans.result = ans.len;
    }
    close(fd);
    return ans.result;
}

/* A non-zero handle for the Winamp class while the stand-in listens, else 0. */
void *FindWindow(const char *class_name, const char *window_name)
{
    int fd;
    (void)window_name;
    if (!class_name || strcmp(class_name, WINAMP_CLASS) != 0 || (fd = connect_winamp()) < 0)
        return 0;
    close(fd);
    return (void *)1;
}

/* WM_COPYDATA carries the address of a COPYDATASTRUCT as WoWAMP lays it out:
   int dwData, int cbData, char *lpData. Any other message carries plain numbers. */
int SendMessage(void *hwnd, int msg, int wparam, long lparam)
{
    if (!hwnd)
        return 0;
    if (msg == WM_COPYDATA) {
        const struct { int dwData, cbData; const char *lpData; } *cds = (const void *)lparam;
        int len = cds->lpData ? (int)strlen(cds->lpData) : 0;
        return ask(msg, wparam, 0, cds->dwData, cds->lpData, len, 0, 0);
    }
    return ask(msg, wparam, (int)lparam, 0, 0, 0, 0, 0);
}

int SendMessageA(void *hwnd, int msg, int wparam, long lparam)
{
    return SendMessage(hwnd, msg, wparam, lparam);
}

int GetWindowText(void *hwnd, char *text, int cch)
{
    if (!hwnd || !text || cch <= 0)
        return 0;
    return ask(WM_GETTEXT, cch, 0, 0, 0, 0, text, cch);
}

/* The on-screen title window asks to stay on top; there is nothing to do here. */
int SetWindowPos(void *hwnd, int after, int x, int y, int cx, int cy, int flags)
{
    (void)hwnd; (void)after; (void)x; (void)y; (void)cx; (void)cy; (void)flags;
    return 1;
}
