/* Stand-in for shell32.dll: ShellExecuteA and ShellExecuteExA.
   An executable file is run with its parameters; anything else is handed to xdg-open.
   The verb "properties" prints the file's name, size and modification time. Each call is also
   appended to the file SHELL32_LOG names, when that is set. */
#include <stdio.h>
#include <string.h>
#include <spawn.h>
#include <stdlib.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>
#include <stdint.h>
#include <sys/wait.h>

extern char **environ;

static void report(const char *what, const char *file)
{
    const char *log = getenv("SHELL32_LOG");
    FILE *f;
    if (log && (f = fopen(log, "a")) != NULL) {
        fprintf(f, "%s %s\n", what, file);
        fclose(f);
    }
}

typedef struct {
    int cbSize;
    int fMask;
    intptr_t hwnd;
    const char *lpVerb;
    const char *lpFile;
    const char *lpParameters;
    const char *lpDirectory;
    int nShow;
    intptr_t hInstApp;
    intptr_t lpIDList;
    const char *lpClass;
    intptr_t hkeyClass;
    int dwHotKey;
    intptr_t hIcon;
    intptr_t hProcess;
} SHELLEXECUTEINFOA;

int ShellExecuteA(intptr_t hwnd, const char *op, const char *file, const char *params, const char *dir, int show)
{
    char *argv[34];
    char buf[4096];
    int argc = 0;
    pid_t pid;
    int status;
    struct stat st;
    if (!file || stat(file, &st) != 0)
        return 2; /* ERROR_FILE_NOT_FOUND */
    if (S_ISREG(st.st_mode) && access(file, X_OK) == 0) {
        argv[argc++] = (char *)file;
        if (params) {
            snprintf(buf, sizeof buf, "%s", params);
            for (char *t = strtok(buf, " "); t && argc < 33; t = strtok(NULL, " "))
                argv[argc++] = t;
        }
    } else {
        argv[argc++] = "xdg-open";
        argv[argc++] = (char *)file;
    }
    argv[argc] = NULL;
    /* The program is started from a child that ends at once, so it is nobody's child and
       leaves no zombie behind when it ends. */
    pid = fork();
    if (pid == 0)
        _exit(posix_spawnp(&pid, argv[0], NULL, NULL, argv, environ) != 0);
    if (pid < 0 || waitpid(pid, &status, 0) < 0 || status != 0)
        return 31; /* SE_ERR_NOASSOC */
    fprintf(stderr, "shell32: %s %s\n", argv[0], file);
    report(argv[0], file);
    return 42;
}

int ShellExecuteExA(SHELLEXECUTEINFOA *info)
{
    struct stat st;
    char when[64];
    if (info->lpVerb && strcmp(info->lpVerb, "properties") == 0) {
        if (!info->lpFile || stat(info->lpFile, &st) != 0)
            return 0;
        strftime(when, sizeof when, "%Y-%m-%d %H:%M:%S", localtime(&st.st_mtime));
        printf("Properties of %s: %lld bytes, modified %s\n", info->lpFile, (long long)st.st_size, when);
        fflush(stdout);
        report("properties", info->lpFile);
        info->hInstApp = 42;
        return 1;
    }
    info->hInstApp = ShellExecuteA(info->hwnd, info->lpVerb, info->lpFile, info->lpParameters, info->lpDirectory, info->nShow);
    return info->hInstApp > 32;
}

int ShellExecuteEx(SHELLEXECUTEINFOA *info)
{
    return ShellExecuteExA(info);
}
