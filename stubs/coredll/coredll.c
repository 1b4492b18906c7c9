/* Stand-in for Windows CE's coredll.dll: only MessageBeep, which sounds the terminal bell.
   Mono finds it beside the program as libcoredll.so. */
#include <stdio.h>

short MessageBeep(short wType)
{
    (void)wType;
    fputc('\a', stdout);
    fflush(stdout);
    return 1;
}
