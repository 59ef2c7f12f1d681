/*
 * Stand-in for the kernel32 process snapshot (Toolhelp) entry points that 005_ESRemoteUtility
 * declares (CreateToolhelp32Snapshot, Process32First/Next, CloseHandle, GetCurrentProcessId),
 * served from the machine's process list in /proc. A Mono program shows under the name of its
 * .exe (as on Windows), not under the name of the runtime.
 */
#include <ctype.h>
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

typedef struct {          /* PROCESSENTRY32 (ANSI): nine 4-byte fields and a 260-byte name */
    int dwSize, cntUsage, th32ProcessID, th32DefaultHeapID, th32ModuleID, cntThreads,
        th32ParentProcessID, pcPriClassBase, dwFlags;
    char szExeFile[260];
} PROCESSENTRY32;

#define MAX_SNAPSHOTS 16
static struct { PROCESSENTRY32 *list; int count, next; } snapshots[MAX_SNAPSHOTS];

unsigned int GetCurrentProcessId(void) { return (unsigned int)getpid(); }

/* The .exe a Mono process runs (first argument ending in .exe), else the program's own name. */
static void exe_name(int pid, char *out, size_t size)
{
    char path[64], buf[4096], *arg, *name = NULL;
    size_t n;
    FILE *f;
    out[0] = 0;
    snprintf(path, sizeof path, "/proc/%d/cmdline", pid);
    if (!(f = fopen(path, "rb"))) return;
    n = fread(buf, 1, sizeof buf - 1, f);
    fclose(f);
    buf[n] = 0;
    for (arg = buf; arg < buf + n; arg += strlen(arg) + 1) {
        size_t len = strlen(arg);
        if (arg == buf) name = arg;
        else if (len > 4 && strcasecmp(arg + len - 4, ".exe") == 0) { name = arg; break; }
    }
    if (name) {
        char *slash = strrchr(name, '/'), *back = strrchr(name, '\\');
        if (back > slash) slash = back;
        snprintf(out, size, "%s", slash ? slash + 1 : name);
    }
}

void *CreateToolhelp32Snapshot(int flags, int processId)
{
    int h, cap = 256, count = 0;
    PROCESSENTRY32 *list;
    DIR *dir;
    struct dirent *d;
    (void)flags; (void)processId;
    for (h = 0; h < MAX_SNAPSHOTS && snapshots[h].list; h++) ;
    if (h == MAX_SNAPSHOTS || !(dir = opendir("/proc"))) return (void *)(long)-1; /* INVALID_HANDLE_VALUE */
    list = calloc(cap, sizeof *list);
    while ((d = readdir(dir))) {
        char path[64], stat[512], *p;
        int pid = atoi(d->d_name), ppid = 0, threads = 0;
        FILE *f;
        if (pid <= 0) continue;
        snprintf(path, sizeof path, "/proc/%d/stat", pid);
        if (!(f = fopen(path, "r"))) continue;
        p = fgets(stat, sizeof stat, f);
        fclose(f);
        /* "pid (comm) state ppid ..."; field 20 is the thread count */
        if (!p || !(p = strrchr(stat, ')'))) continue;
        sscanf(p + 2, "%*c %d %*d %*d %*d %*d %*u %*u %*u %*u %*u %*u %*u %*d %*d %*d %*d %d", &ppid, &threads);
        if (count == cap) list = realloc(list, (cap *= 2) * sizeof *list);
        memset(&list[count], 0, sizeof list[count]);
        list[count].dwSize = sizeof(PROCESSENTRY32);
        list[count].th32ProcessID = pid;
        list[count].th32ParentProcessID = ppid;
        list[count].cntThreads = threads;
        exe_name(pid, list[count].szExeFile, sizeof list[count].szExeFile);
        count++;
    }
    closedir(dir);
    snapshots[h].list = list;
    snapshots[h].count = count;
    snapshots[h].next = 0;
    return (void *)(long)(h + 1);
}

static int next_entry(int handle, PROCESSENTRY32 *entry)
{
    int h = handle - 1;
    if (h < 0 || h >= MAX_SNAPSHOTS || !snapshots[h].list || snapshots[h].next >= snapshots[h].count) return 0;
    *entry = snapshots[h].list[snapshots[h].next++];
    return 1;
}

int Process32First(int handle, PROCESSENTRY32 *entry)
{
    if (handle >= 1 && handle <= MAX_SNAPSHOTS) snapshots[handle - 1].next = 0;
    return next_entry(handle, entry);
}

int Process32Next(int handle, PROCESSENTRY32 *entry) { return next_entry(handle, entry); }

int CloseHandle(int handle)
{
    int h = handle - 1;
    if (h < 0 || h >= MAX_SNAPSHOTS || !snapshots[h].list) return 0;
    free(snapshots[h].list);
    snapshots[h].list = NULL;
    return 1;
}
