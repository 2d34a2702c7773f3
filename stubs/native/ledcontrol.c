/* Stand-in for ledcontrol.dll, the document camera's light (a device that is not here).
   Keeps the level of each light, reports every call on stderr and, when the environment
   variable LEDCONTROL_LOG names a file, appends "id level" to it. */
#include <stdio.h>
#include <stdlib.h>

static int levels[64];

int Set_Light_B(int id, int level)
{
    const char *log = getenv("LEDCONTROL_LOG");
    if (id >= 0 && id < 64)
        levels[id] = level;
    fprintf(stderr, "ledcontrol: light %d set to level %d\n", id, level);
    if (log) {
        FILE *f = fopen(log, "a");
        if (f) {
            fprintf(f, "%d %d\n", id, level);
            fclose(f);
        }
    }
    return 0;
}
