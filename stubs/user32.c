/* Stand-in for user32.dll's keybd_event alone: each key event is appended to the file named by
 * USER32_KEYS as a line "vk flags", vk in hex (e.g. "AF 0"). */
#include <stdio.h>
#include <stdlib.h>

void keybd_event(unsigned char vk, unsigned char scan, int flags, int extra_info)
{
    const char *path = getenv("USER32_KEYS");
    FILE *f = path ? fopen(path, "a") : NULL;
    if (f) {
        fprintf(f, "%X %d\n", vk, flags);
        fclose(f);
    }
}
