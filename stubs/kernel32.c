/* Stand-in for the four kernel32 console functions that Form1.StopProgram calls, for Mono on
   Linux: Ctrl+C on the attached process becomes SIGINT. Built into libkernel32.so beside the
   program; App.config maps the DllImport names to it. */
#include <signal.h>
#include <stddef.h>
#include <sys/types.h>

static pid_t attached;
static void (*previous)(int) = SIG_DFL;

int AttachConsole(unsigned int pid)
{
    if (attached != 0 || pid == 0 || kill((pid_t)pid, 0) != 0)
        return 0;
    attached = (pid_t)pid;
    return 1;
}

int FreeConsole(void)
{
    int had = attached != 0;
    attached = 0;
    return had;
}

int SetConsoleCtrlHandler(void *handler, int add)
{
    if (handler != NULL)
        return 0;
    if (add)
        previous = signal(SIGINT, SIG_IGN);
    else
        signal(SIGINT, previous);
    return 1;
}

int GenerateConsoleCtrlEvent(unsigned int event, unsigned int group)
{
    (void)group;
    if (event != 0 || attached == 0)
        return 0;
    return kill(attached, SIGINT) == 0;
}
