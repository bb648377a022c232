/* Stand-in for Windows' user32.dll, which cannot be had here: Mono loads it as libuser32.dll.so for
 * frmMain's "Declare ... Lib "user32.dll"". It holds only the two calls that the program makes to put an
 * album's details into Notepad's Edit box. The text handed over with WM_SETTEXT is written to the file
 * that the environment variable ELDELIN_NOTEPAD_TEXT names, or else to standard output.
 * Build: gcc -shared -fPIC -o libuser32.dll.so user32.c */
#include <stdio.h>
#include <stdlib.h>
#include <stdint.h>

#define WM_SETTEXT 0x000C

/* The one window that stands for Notepad's Edit box. */
intptr_t FindWindowExA(intptr_t parent, intptr_t after, const char *className, const char *windowName)
{
    return 1;
}

int32_t SendMessageA(intptr_t window, int32_t message, intptr_t wParam, const char *lParam)
{
    if (window == 0 || message != WM_SETTEXT || lParam == NULL)
        return 0;
    const char *path = getenv("ELDELIN_NOTEPAD_TEXT");
    FILE *out = path ? fopen(path, "w") : stdout;
    if (out == NULL)
        return 0;
    fputs(lParam, out);
    if (out == stdout)
        fflush(out);
    else
        fclose(out);
    return 1;
}
