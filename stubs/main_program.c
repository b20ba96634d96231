/* Stand-in for the main program that AutoUpdate updates, built as "OBERON.exe" and
 * "OBERON Center.exe". On start it appends one line naming itself to
 * main-program-started.txt beside it, then stays running until it is ended. */
#include <libgen.h>
#include <limits.h>
#include <stdio.h>
#include <string.h>
#include <unistd.h>

int main(void)
{
    char self[PATH_MAX], log[PATH_MAX + 32], name[PATH_MAX];
    ssize_t n = readlink("/proc/self/exe", self, sizeof self - 1);
    if (n < 0)
        return 1;
    self[n] = '\0';
    strcpy(name, basename(strdup(self)));
    snprintf(log, sizeof log, "%s/main-program-started.txt", dirname(self));
    FILE *f = fopen(log, "a");
    if (f) {
        fprintf(f, "%s started\n", name);
        fclose(f);
    }
    for (;;)
        pause();
}
