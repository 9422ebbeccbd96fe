/* Stand-in for the Windows kernel32.dll, not part of WoWAMP: only Sleep, which WoWAMP declares.
   Mono loads it as libkernel32.so. */
#include <time.h>

void Sleep(unsigned int milliseconds)
{
    struct timespec t = { milliseconds / 1000, (milliseconds % 1000) * 1000000L };
    if (milliseconds > 0)
        nanosleep(&t, 0);
}
