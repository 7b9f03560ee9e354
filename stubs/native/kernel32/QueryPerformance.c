/* Stand-in for kernel32.dll's QueryPerformanceFrequency/QueryPerformanceCounter (Windows-only): the
 * counter is the monotonic clock in nanoseconds, so the frequency is 10^9 ticks per second. Both succeed
 * (nonzero; a 16-bit Short, as the callers declare it). */
#include <stdint.h>
#include <time.h>

short QueryPerformanceFrequency(int64_t *frequency)
{
    *frequency = 1000000000LL;
    return 1;
}

short QueryPerformanceCounter(int64_t *count)
{
    struct timespec now;
    clock_gettime(CLOCK_MONOTONIC, &now);
    *count = (int64_t)now.tv_sec * 1000000000LL + now.tv_nsec;
    return 1;
}
