/*
 * Stand-in for Windows' shell32.dll (see the README), loaded by Mono for the program's
 * "Declare ... Lib "shell32.dll"". ShellExecuteA hands a file or a web address to the desktop's
 * opener, xdg-open, and answers as ShellExecute does: above 32 when the opener was started.
 * Backslashes of a file path are taken as folder separators, as on Windows.
 */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <sys/wait.h>
#include <unistd.h>

#define SE_ERR_FNF 2
#define SE_ERR_OOM 8
#define SE_STARTED 42

intptr_t ShellExecuteA(void *hwnd, const char *operation, const char *file, const char *parameters,
                       const char *directory, int showCmd)
{
    if (file == NULL || *file == '\0')
        return SE_ERR_FNF;
    char *target = strdup(file);
    if (target == NULL)
        return SE_ERR_OOM;
    int isAddress = strstr(target, "://") != NULL;
    if (!isAddress) {
        for (char *c = target; *c; c++)
            if (*c == '\\')
                *c = '/';
        if (access(target, F_OK) != 0) {
            free(target);
            return SE_ERR_FNF;
        }
    }
    /* The opener runs on its own: a child starts it and leaves at once, so no zombie is left. */
    pid_t child = fork();
    if (child == 0) {
        if (fork() == 0) {
            setsid();
            execlp("xdg-open", "xdg-open", target, (char *)NULL);
            _exit(127);
        }
        _exit(0);
    }
    free(target);
    if (child < 0)
        return SE_ERR_OOM;
    waitpid(child, NULL, 0);
    return SE_STARTED;
}
