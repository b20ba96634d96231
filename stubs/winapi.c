/* Stand-in for the two Windows calls of AutoUpdate's jobs, built as libkernel32.so and
 * libuser32.so beside AutoUpdate.exe, where Mono looks them up.
 * MoveFileExA records the delayed operation as one line in MoveFileEx.txt beside the library;
 * ExitWindowsEx prints that a restart was asked for. Both report success. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <libgen.h>
#include <limits.h>
#include <stdio.h>
#include <string.h>

int MoveFileExA(const char *existing, const char *new_name, int flags)
{
    Dl_info info;
    char dir[PATH_MAX], log[PATH_MAX + 32];
    if (!dladdr((void *)MoveFileExA, &info))
        return 0;
    strncpy(dir, info.dli_fname, sizeof dir - 1);
    dir[sizeof dir - 1] = '\0';
    snprintf(log, sizeof log, "%s/MoveFileEx.txt", dirname(dir));
    FILE *f = fopen(log, "a");
    if (!f)
        return 0;
    fprintf(f, "%s|%s|%d\n", existing, new_name ? new_name : "(none)", flags);
    fclose(f);
    return 1;
}

int ExitWindowsEx(int flags, int reserved)
{
    printf("ExitWindowsEx: a restart was asked for, flags %d\n", flags);
    fflush(stdout);
    return 1;
}
