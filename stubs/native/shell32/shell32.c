/* Stand-in for the Windows shell's ShellExecute (shell32), which Purchase.ShowBuyDialog calls to open
 * the buy page: it hands the file or address to the desktop's opener, xdg-open, and does not wait for
 * it. Like the Windows call it returns a value above 32 on success and an error code (32 or less)
 * when the opener cannot be started. Only the "open" verb (or none) is known. */
#include <errno.h>
#include <fcntl.h>
#include <string.h>
#include <sys/types.h>
#include <sys/wait.h>
#include <unistd.h>

#define SE_ERR_FNF 2
#define SE_ERR_OOM 8
#define SE_ERR_NOASSOC 31
#define SE_OK 42

int ShellExecute(int hwnd, const char *verb, const char *file, const char *params,
                 const char *dir, int show)
{
    int fds[2], err = 0, status;
    pid_t pid;
    (void)hwnd; (void)params; (void)show;
    if (file == NULL || file[0] == 0) return SE_ERR_FNF;
    if (verb != NULL && verb[0] != 0 && strcmp(verb, "open") != 0) return SE_ERR_NOASSOC;
    if (pipe(fds) != 0) return SE_ERR_OOM;
    pid = fork();
    if (pid < 0) { close(fds[0]); close(fds[1]); return SE_ERR_OOM; }
    if (pid == 0) {
        /* The child starts the opener in a grandchild and leaves, so nothing is left to reap. The
         * pipe closes at a successful exec; a failed one writes its errno into it first. */
        close(fds[0]);
        fcntl(fds[1], F_SETFD, FD_CLOEXEC);
        if (fork() == 0) {
            if (dir != NULL && dir[0] != 0 && chdir(dir) != 0) { /* a Windows folder such as C:\ is not here */ }
            execlp("xdg-open", "xdg-open", file, (char *)NULL);
            err = errno;
            if (write(fds[1], &err, sizeof err) < 0) { }
            _exit(127);
        }
        _exit(0);
    }
    close(fds[1]);
    waitpid(pid, &status, 0);
    while (read(fds[0], &err, sizeof err) < 0 && errno == EINTR) { }
    close(fds[0]);
    return err != 0 ? SE_ERR_NOASSOC : SE_OK;
}
