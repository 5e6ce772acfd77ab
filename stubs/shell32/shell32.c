/* Stand-in for Windows' shell32.dll ShellExecuteA: hands the file to xdg-open.
   VATPro.exe.config and ObdeVan.dll.config map "shell32.dll" to this library (dllmap). */
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <sys/wait.h>

#define SE_ERR_FNF 2      /* the specified file was not found */
#define SE_ERR_OOM 8      /* not enough memory */
#define SE_ERR_NOASSOC 31 /* no application associated */

/* Backslashes become slashes and a leading drive letter ("C:") is dropped, as MONO_IOMAP=all
   does for the program's own file access. */
static char *local_path(const char *file)
{
    char *p = strdup(file), *c;
    if (p == NULL) return NULL;
    for (c = p; *c; c++) if (*c == '\\') *c = '/';
    if (((p[0] >= 'A' && p[0] <= 'Z') || (p[0] >= 'a' && p[0] <= 'z')) && p[1] == ':')
        memmove(p, p + 2, strlen(p + 2) + 1);
    return p;
}

static int on_path(const char *prog)
{
    const char *path = getenv("PATH");
    char buf[4096];
    while (path && *path) {
        size_t n = strcspn(path, ":");
        if (n > 0 && n + strlen(prog) + 2 < sizeof buf) {
            memcpy(buf, path, n);
            buf[n] = '/';
            strcpy(buf + n + 1, prog);
            if (access(buf, X_OK) == 0) return 1;
        }
        path += n;
        if (*path == ':') path++;
    }
    return 0;
}

/* Returns above 32 once xdg-open has been started; the viewer runs on its own. The operation,
   parameters, folder and show command are not used. */
int ShellExecuteA(int hwnd, const char *op, const char *file, const char *params, const char *dir, int show)
{
    char *p;
    pid_t pid;
    int st;
    if (file == NULL) return SE_ERR_FNF;
    p = local_path(file);
    if (p == NULL) return SE_ERR_OOM;
    if (access(p, F_OK) != 0) { free(p); return SE_ERR_FNF; }
    if (!on_path("xdg-open")) { free(p); return SE_ERR_NOASSOC; }
    pid = fork();
    if (pid < 0) { free(p); return SE_ERR_OOM; }
    if (pid == 0) {
        /* A second fork leaves xdg-open to init, so the program keeps no child to reap. */
        setsid();
        if (fork() == 0) {
            execlp("xdg-open", "xdg-open", p, (char *)NULL);
            _exit(127);
        }
        _exit(0);
    }
    waitpid(pid, &st, 0);
    free(p);
    return 42;
}
