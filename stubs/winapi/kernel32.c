/*
 * Stand-in for OutputDebugStringA of Windows' kernel32.dll, for running the project under Mono on
 * Linux: Mono loads this libkernel32.so in place of kernel32.dll. There is no debugger to take the
 * message here, so it goes to standard error, where a debug viewer would show it.
 */
#include <stdio.h>

void OutputDebugStringA(const char *lpOutputString)
{
    if (lpOutputString)
        fputs(lpOutputString, stderr);
}
