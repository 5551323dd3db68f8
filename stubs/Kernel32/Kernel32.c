/* Stand-in for Kernel32.dll's QueryPerformanceCounter and QueryPerformanceFrequency, which
   HiResGameTimer declares. There is no Kernel32 under Mono: this counts clock_gettime(CLOCK_MONOTONIC)
   in the unit Windows reports, 100 ns, so the frequency is 10,000,000 counts per second (the
   GameTimer ticks that Animation times its keys in). Built into
   libkernel32stub.so with gcc; CALNOTIXLibsGameToolsR2.dll.config maps Kernel32.dll to it. */
#include <stdint.h>
#include <time.h>

int QueryPerformanceCounter(int64_t *count)
{
    struct timespec now;
    if (clock_gettime(CLOCK_MONOTONIC, &now) != 0) return 0;
    *count = (int64_t)now.tv_sec * 10000000 + now.tv_nsec / 100;
    return 1;
}

int QueryPerformanceFrequency(int64_t *frequency)
{
    *frequency = 10000000;
    return 1;
}
