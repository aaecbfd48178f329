/* Stand-in for the Windows sound device winmm.dll, which is not to be had off Windows: it plays
   nothing. The build compiles it as libwinmm.so beside the program, where Mono finds it for
   "winmm.dll". Each MCI command is written to standard error and answered with 0 (success). */
#include <stdio.h>

int mciSendStringA(const char *command, char *returnString, unsigned int returnLength, void *callback)
{
    fprintf(stderr, "winmm: %s\n", command ? command : "");
    return 0;
}
