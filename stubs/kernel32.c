/* Stand-in for the one Windows kernel32 function the program declares, GetTickCount, which
 * Linux lacks. Built as libkernel32.so beside the .exe, where Mono finds "kernel32".
 * It gives milliseconds from a monotonic clock. */
#include <time.h>

long long GetTickCount(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (long long)ts.tv_sec * 1000 + ts.tv_nsec / 1000000;
}
