/* Stand-in support, not part of WoWAMP: what libuser32.so and the Winamp stand-in (winamp.c)
   say to each other over a Unix socket, in place of the window messages Windows would carry. */
#define WINAMP_SOCKET "/tmp/winamp-stand-in.sock"
#define WINAMP_CLASS "Winamp v1.x"
#define WM_GETTEXT 0x000D
#define WM_COPYDATA 74
#define WM_COMMAND 0x0111
#define WM_USER 0x0400

/* A request, followed by len bytes of data (the file name of a WM_COPYDATA). */
struct winamp_request { int msg, wparam, lparam, dwdata, len; };
/* An answer, followed by len bytes of text (the window title for WM_GETTEXT). */
struct winamp_answer { int result, len; };
