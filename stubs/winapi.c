/* Stand-in for the Windows DLLs (user32, winmm, advapi32, powrprof, wtsapi32) that the
 * programs call, for running them under Mono on Linux. Each function records its name and
 * arguments, one line a call, to the file named by WINAPI_STANDIN_LOG (else standard error),
 * and answers as Windows does on success. FindWindow finds no window. Built by the build
 * (src/App.vbproj) with gcc as libwinapi.so beside the .exe; dllmap.config points the DLL
 * names at it. */
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <stdint.h>

static void record(const char *format, ...)
{
    const char *path = getenv("WINAPI_STANDIN_LOG");
    FILE *out = path ? fopen(path, "a") : stderr;
    va_list args;
    if (!out) return;
    va_start(args, format);
    vfprintf(out, format, args);
    va_end(args);
    fputc('\n', out);
    if (out != stderr) fclose(out);
}

static const char *text(const char *s) { return s ? s : "(null)"; }

/* user32 */
intptr_t GetDesktopWindow(void) { record("GetDesktopWindow"); return 0x10010; }
intptr_t SendMessageA(intptr_t hwnd, int msg, intptr_t wparam, intptr_t lparam)
{
    record("SendMessageA %#lx %#x %#lx %#lx", (long)hwnd, msg, (long)wparam, (long)lparam);
    return 0;
}
intptr_t FindWindow(const char *className, const char *windowName)
{
    record("FindWindow %s %s", text(className), text(windowName));
    return 0;
}
int MoveWindow(intptr_t hwnd, int x, int y, int width, int height, int repaint)
{
    record("MoveWindow %#lx %d %d %d %d %d", (long)hwnd, x, y, width, height, repaint);
    return 1;
}
int ExitWindowsEx(unsigned flags, unsigned reason) { record("ExitWindowsEx %#x %#x", flags, reason); return 1; }
int LockWorkStation(void) { record("LockWorkStation"); return 1; }

/* winmm */
int mciSendStringA(const char *command, char *reply, unsigned replyLength, intptr_t callback)
{
    record("mciSendStringA %s", text(command));
    if (reply && replyLength) reply[0] = 0;
    return 0;
}

/* advapi32 */
int OpenProcessToken(intptr_t process, unsigned access, intptr_t *token)
{
    record("OpenProcessToken %#x", access);
    *token = 0x2a0;
    return 1;
}
int LookupPrivilegeValueA(const char *systemName, const char *name, int64_t *luid)
{
    record("LookupPrivilegeValueA %s", text(name));
    *luid = 19; /* the local id Windows gives SeShutdownPrivilege */
    return 1;
}
int AdjustTokenPrivileges(intptr_t token, int disableAll, const uint32_t *newState, unsigned length,
                          void *previousState, unsigned *returnLength)
{
    record("AdjustTokenPrivileges %#lx count %u luid %u attributes %#x", (long)token, newState[0], newState[1], newState[3]);
    return 1;
}
int InitiateSystemShutdownExA(const char *machine, const char *message, unsigned timeout, int force,
                              int reboot, unsigned reason)
{
    record("InitiateSystemShutdownExA %s %u force %d reboot %d", text(machine), timeout, force, reboot);
    return 1;
}

/* powrprof */
unsigned char SetSuspendState(unsigned char hibernate, unsigned char force, unsigned char disableWake)
{
    record("SetSuspendState hibernate %d force %d", hibernate, force);
    return 1;
}

/* wtsapi32 */
int WTSDisconnectSession(intptr_t server, unsigned session, int wait)
{
    record("WTSDisconnectSession %#lx %d", (long)server, (int)session);
    return 1;
}
