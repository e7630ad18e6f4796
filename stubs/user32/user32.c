/* Stand-in for MessageBeep of Windows' user32.dll, which is not to be had here. The speaker is a
   device and is not rebuilt: the call writes one line with the beep type to stderr and succeeds.
   Built into libuser32.so beside the program, where Mono looks for user32.dll. */
#include <stdio.h>

int MessageBeep(unsigned int type)
{
    fprintf(stderr, "MessageBeep %u\n", type);
    return 1;
}
