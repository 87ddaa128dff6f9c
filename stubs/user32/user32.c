/* Stand-in for the Windows desktop's user32.dll, which Mono cannot load away from Windows.
   It holds only SetWallPaper's call: the wallpaper change is recorded on standard output. */
#include <stdio.h>

int SystemParametersInfo(int uAction, int uParam, const char *lpvParam, int fuWinIni)
{
    printf("SystemParametersInfo action=%d file=%s flags=%d\n", uAction, lpvParam ? lpvParam : "", fuWinIni);
    fflush(stdout);
    return 1;
}
