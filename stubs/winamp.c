/* Stand-in for the Winamp player, not part of WoWAMP and not a player: it keeps a playlist, a
   current track, a play state and a position, changes them as WoWAMP's messages ask, and prints
   a line for each message. libuser32.so brings the messages over a Unix socket. Started as
   "WINAMP.EXE [/class=...]"; it stops on Ctrl+C or SIGTERM. */
#include <ctype.h>
#include <signal.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>
#include <sys/socket.h>
#include <sys/un.h>
#include "winamp.h"

enum { STOPPED = 0, PLAYING = 1, PAUSED = 3 };

static char **tracks;
static int track_count, current, status, shuffle, repeat, volume = 50;
static long long position_ms, playing_since;

static long long now_ms(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec * 1000LL + t.tv_nsec / 1000000;
}

/* The song position advances while playing. */
static long long position(void)
{
    return status == PLAYING ? position_ms + now_ms() - playing_since : position_ms;
}

static void set_position(long long ms)
{
    position_ms = ms;
    playing_since = now_ms();
}

static void set_status(int new_status)
{
    position_ms = position();
    playing_since = now_ms();
    status = new_status;
}

/* "<n>. <track name> - Winamp", the name being the file name without folder or extension. */
static void title(char *out, size_t size)
{
    const char *name, *slash;
    const char *dot;
    if (track_count == 0) {
        snprintf(out, size, "Winamp");
        return;
    }
    name = tracks[current];
    if ((slash = strrchr(name, '/')))
        name = slash + 1;
    dot = strrchr(name, '.');
    snprintf(out, size, "%d. %.*s - Winamp", current + 1, dot ? (int)(dot - name) : (int)strlen(name), name);
}

static void add_track(const char *line)
{
    tracks = realloc(tracks, (track_count + 1) * sizeof *tracks);
    tracks[track_count++] = strdup(line);
}

static void clear_playlist(void)
{
    while (track_count > 0)
        free(tracks[--track_count]);
    current = 0;
    set_status(STOPPED);
    set_position(0);
}

/* A playlist (.m3u, .m3u8) adds its lines that are not blank or comments; another file is one track. */
static void load(char *file)
{
    char line[4096], *ext;
    FILE *f;
    int before = track_count;
    for (char *c = file; *c; c++)
        if (*c == '\\')
            *c = '/';
    ext = strrchr(file, '.');
    if (ext && (!strcasecmp(ext, ".m3u") || !strcasecmp(ext, ".m3u8")) && (f = fopen(file, "r"))) {
        while (fgets(line, sizeof line, f)) {
            line[strcspn(line, "\r\n")] = 0;
            if (line[0] && line[0] != '#')
                add_track(line);
        }
        fclose(f);
    } else {
        add_track(file);
    }
    printf("loaded %s: %d track(s)\n", file, track_count - before);
}

static void move(int step)
{
    if (track_count == 0)
        return;
    if (shuffle)
        current = rand() % track_count;
    else if (current + step >= 0 && current + step < track_count)
        current += step;
    else if (repeat)
        current = step > 0 ? 0 : track_count - 1;
    set_position(0);
}

static int user_message(int id, int value, const char **what)
{
    switch (id) {
    case 100: *what = "play"; set_status(track_count ? PLAYING : STOPPED); set_position(0); return 0;
    case 101: *what = "clear playlist"; clear_playlist(); return 0;
    case 104: *what = "get status"; return status;
    case 105: *what = "get song position"; return (int)position();
    case 106: *what = "set song position"; set_position(value); return 0;
    case 121: *what = "set track position";
        if (value >= 0 && value < track_count)
            current = value;
        set_position(0);
        return 0;
    case 125: *what = "get track position"; return current;
    case 252: *what = "set shuffle"; shuffle = value != 0; return 0;
    case 253: *what = "set repeat"; repeat = value != 0; return 0;
    }
    *what = "unknown";
    return 0;
}

static void command(int id, const char **what)
{
    switch (id) {
    case 40044: *what = "previous"; move(-1); return;
    case 40045: *what = "play"; user_message(100, 0, what); *what = "play"; return;
    case 40046: *what = "pause";
        if (status != STOPPED)
            set_status(status == PLAYING ? PAUSED : PLAYING);
        return;
    case 40047: case 40147: *what = "stop"; set_status(STOPPED); set_position(0); return;
    case 40048: *what = "next"; move(1); return;
    case 40058: *what = "volume up"; if (volume < 100) volume++; return;
    case 40059: *what = "volume down"; if (volume > 0) volume--; return;
    }
    *what = "unknown";
}

static void serve(int fd)
{
    struct winamp_request req;
    struct winamp_answer ans = { 0, 0 };
    char data[4096] = "", text[1024] = "";
    const char *what = "";
    if (read(fd, &req, sizeof req) != sizeof req)
        return; /* FindWindow only looks */
    if (req.len < 0 || req.len >= (int)sizeof data || (req.len && read(fd, data, req.len) != req.len))
        return;
    data[req.len] = 0;
    if (req.msg == WM_COPYDATA) {
        printf("WM_COPYDATA %d: ", req.dwdata);
        if (req.dwdata == 100)
            load(data);
        else
            printf("ignored\n");
    } else if (req.msg == WM_GETTEXT) {
        title(text, sizeof text);
        ans.len = (int)strlen(text);
        printf("WM_GETTEXT: %s\n", text);
    } else if (req.msg == WM_USER) {
        ans.result = user_message(req.lparam, req.wparam, &what);
        printf("WM_USER %d (%s) %d -> %d\n", req.lparam, what, req.wparam, ans.result);
    } else if (req.msg == WM_COMMAND) {
        command(req.wparam, &what);
        title(text, sizeof text);
        printf("WM_COMMAND %d (%s): %s, %s\n", req.wparam, what,
               status == PLAYING ? "playing" : status == PAUSED ? "paused" : "stopped", text);
        ans.len = 0;
    } else {
        printf("message %d ignored\n", req.msg);
    }
    fflush(stdout);
    if (write(fd, &ans, sizeof ans) == sizeof ans && ans.len)
        write(fd, text, ans.len);
}

static void quit(int sig)
{
    (void)sig;
    unlink(WINAMP_SOCKET);
    _exit(0);
}

int main(int argc, char **argv)
{
    struct sockaddr_un addr = { .sun_family = AF_UNIX };
    int listener = socket(AF_UNIX, SOCK_STREAM, 0), fd;
    strncpy(addr.sun_path, WINAMP_SOCKET, sizeof addr.sun_path - 1);
    unlink(WINAMP_SOCKET);
    if (listener < 0 || bind(listener, (struct sockaddr *)&addr, sizeof addr) != 0 || listen(listener, 8) != 0) {
        perror(WINAMP_SOCKET);
        return 1;
    }
    signal(SIGINT, quit);
    signal(SIGTERM, quit);
    signal(SIGHUP, quit);
    signal(SIGPIPE, SIG_IGN);
    srand((unsigned)time(0));
    printf("Winamp stand-in listening at %s%s%s\n", WINAMP_SOCKET, argc > 1 ? ", started with " : "", argc > 1 ? argv[1] : "");
    fflush(stdout);
    while ((fd = accept(listener, 0, 0)) >= 0) {
        serve(fd);
        close(fd);
    }
    quit(0);
    return 0;
}
