/* Stand-in for Kernel32.dll's QueryPerformanceCounter and QueryPerformanceFrequency, which
   HiResGameTimer declares. There is no Kernel32 under Mono: this counts nanoseconds of
   clock_gettime(CLOCK_MONOTONIC), so the frequency is 1e9 counts per second. Built into
   libkernel32stub.so with gcc; CALNOTIXLibsGameToolsR2.dll.config maps Kernel32.dll to it. */
#include <stdint.h>
#include <time.h>

int QueryPerformanceCounter(int64_t *count)
{
    struct timespec now;
    if (clock_gettime(CLOCK_MONOTONIC, &now) != 0) return 0;
    *count = (int64_t)now.tv_sec * 1000000000 + now.tv_nsec;
    return 1;
}

int QueryPerformanceFrequency(int64_t *frequency)
{
    *frequency = 1000000000;
    return 1;
}
