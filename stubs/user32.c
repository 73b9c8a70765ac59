/* Stand-in for Windows' user32, which Linux lacks: only the two functions the program calls.
   A window of class C exists while a file named C stands in the folder $USER32_WINDOWS; that
   file is the running player. A message sent to the window is appended to it as a line
   "wMsg wParam lParam". Windows here have no titles, so windowName is not compared.
   Built by: gcc -shared -fPIC -o stubs/libuser32.so stubs/user32.c */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <unistd.h>

static char window[4096]; /* the file of the window found last; its handle is 1 */

intptr_t FindWindowA(const char *className, const char *windowName)
{
    const char *windows = getenv("USER32_WINDOWS");
    if (windows == NULL || className == NULL) return 0;
    snprintf(window, sizeof window, "%s/%s", windows, className);
    return access(window, F_OK) == 0 ? 1 : 0;
}

int32_t SendMessageA(intptr_t hwnd, int32_t wMsg, int32_t wParam, int32_t lParam)
{
    FILE *f;
    if (hwnd != 1 || (f = fopen(window, "a")) == NULL) return 0;
    fprintf(f, "%d %d %d\n", wMsg, wParam, lParam);
    fclose(f);
    return 0;
}
