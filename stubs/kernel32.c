/* Stand-in for Windows' kernel32.dll: the one call MinimaxiBis makes, Sleep(ms).
   Built by stubs/setup.sh as libkernel32.so, which Mono loads for Declare ... Lib "kernel32". */
#include <time.h>

void Sleep(int ms)
{
    struct timespec t = { ms / 1000, (long)(ms % 1000) * 1000000L };
    while (nanosleep(&t, &t) != 0) { }
}
