/*
 * Stand-in for the parts of Windows' user32 that Module_Main calls. There is no Windows window
 * manager here: ReleaseCapture and SendMessageA do nothing. SystemParametersInfoA with
 * SPI_SETDESKWALLPAPER keeps the wallpaper path it is given in $HOME/wallpaper.txt.
 */
#include <stdio.h>
#include <stdlib.h>

#define SPI_SETDESKWALLPAPER 20

__attribute__((visibility("default"))) int ReleaseCapture(void) { return 1; }

__attribute__((visibility("default"))) int SendMessageA(int hWnd, int wMsg, int wParam, int lParam) { return 0; }

__attribute__((visibility("default"))) int SystemParametersInfoA(int uAction, int uParam, const char *lpvParam, int fuWinIni)
{
    char path[4096];
    const char *home = getenv("HOME");
    if (uAction != SPI_SETDESKWALLPAPER || !home)
        return 0;
    snprintf(path, sizeof path, "%s/wallpaper.txt", home);
    FILE *f = fopen(path, "w");
    if (!f)
        return 0;
    fputs(lpvParam ? lpvParam : "", f);
    fclose(f);
    return 1;
}
