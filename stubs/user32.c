/* Stand-in for Windows' user32, which Linux does not have: Mono loads it as libuser32.so.
   PostMessageA posts nothing; it prints the window, message, wParam and lParam it is handed
   on one line of standard output and reports success. */
#include <stdint.h>
#include <stdio.h>

int PostMessageA(intptr_t hwnd, int msg, intptr_t wParam, intptr_t lParam)
{
    printf("PostMessageA hwnd=%ld msg=0x%X wParam=%ld lParam=%ld\n", (long)hwnd, msg, (long)wParam, (long)lParam);
    fflush(stdout);
    return 1;
}
