/* Stand-in for the suite's other programs that are not in this repository (ShowPiece.exe,
   Browser.exe, Board.exe): built under each of those names, it prints its name and waits
   until it is ended. Asked to close (SIGTERM, what Mono's CloseMainWindow sends), it ends at
   once, as a plain program does. */
#include <stdio.h>
#include <string.h>
#include <unistd.h>

int main(int argc, char **argv)
{
    const char *name = strrchr(argv[0], '/');
    printf("%s is running\n", name ? name + 1 : argv[0]);
    fflush(stdout);
    for (;;)
        pause();
    return 0;
}
