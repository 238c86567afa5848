/* Stand-in for Windows' Kernel32.dll: the two performance-counter calls clsExtendedMatching
   declares (Lib "Kernel32", 64-bit out value and result), over the monotonic clock in ns. */
#include <stdint.h>
#include <time.h>

int64_t QueryPerformanceFrequency(int64_t *freq)
{
    *freq = 1000000000;
    return 1;
}

int64_t QueryPerformanceCounter(int64_t *count)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    *count = (int64_t)ts.tv_sec * 1000000000 + ts.tv_nsec;
    return 1;
}
