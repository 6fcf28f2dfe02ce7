/* Stand-in for the Windows functions that Poweroff calls (user32.dll, advapi32.dll, powrprof.dll).
   Mono loads it as libuser32.so, libadvapi32.so and libpowrprof.so when LD_LIBRARY_PATH points here.
   Each function prints its name and arguments and reports success; none acts on this machine. */
#include <stdio.h>

#define SAY(...) (printf(__VA_ARGS__), putchar('\n'), fflush(stdout), 1)

int OpenProcessToken(void *process, int access, void **token)
{
    *token = (void *)1;
    return SAY("OpenProcessToken(%p, 0x%x)", process, access);
}

int LookupPrivilegeValueA(const char *system, const char *name, long long *luid)
{
    *luid = 19; /* the shutdown privilege's LUID on Windows */
    return SAY("LookupPrivilegeValue(%s, %s)", system ? system : "NULL", name);
}

typedef struct __attribute__((packed)) { int count; long long luid; int attributes; } TokenPrivileges;

int AdjustTokenPrivileges(void *token, int disable_all, TokenPrivileges *state, int length, void *previous, void *returned)
{
    return SAY("AdjustTokenPrivileges(%p, %d, {%d, %lld, 0x%x})", token, disable_all, state->count, state->luid, state->attributes);
}

int ExitWindowsEx(int flags, int reason)
{
    return SAY("ExitWindowsEx(0x%x, %d)", flags, reason);
}

int LockWorkStation(void)
{
    return SAY("LockWorkStation()");
}

int SetSuspendState(int hibernate, int force_critical, int disable_wake_event)
{
    return SAY("SetSuspendState(%d, %d, %d)", hibernate, force_critical, disable_wake_event);
}
