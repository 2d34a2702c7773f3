/* Stand-in for the suite's other programs that are not in this repository (ShowPiece.exe,
   Browser.exe, Board.exe): built under each of those names, it prints its name and waits
   until it is ended. Asked to close (SIGTERM, what Mono's CloseMainWindow sends), it takes
   a second to close, as a program closing its window does. */
#include <signal.h>
#include <stdio.h>
#include <string.h>
#include <unistd.h>

static void closing(int sig)
{
    sleep(1);
    _exit(0);
}

int main(int argc, char **argv)
{
    const char *name = strrchr(argv[0], '/');
    signal(SIGTERM, closing);
    printf("%s is running\n", name ? name + 1 : argv[0]);
    fflush(stdout);
    for (;;)
        pause();
    return 0;
}
