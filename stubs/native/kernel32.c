/* Stand-in for the Windows base library kernel32.dll (not to be had here), holding only the
 * functions that the program's jobs reach and Mono lacks, with this machine's figures:
 *   GetVersionExA      - the running kernel's version (uname): major, minor and build numbers of
 *                        its release, platform 4, the value that .NET on this machine gives for
 *                        Environment.OSVersion.Platform (PlatformID.Unix); no service pack text,
 *   GlobalMemoryStatus - physical memory and swap (sysinfo), the process's address space (its
 *                        limit, else the 47-bit user space of x86-64) and what of it is free.
 * Structures have their 64-bit Windows layout. */
#include <stdio.h>
#include <string.h>
#include <sys/resource.h>
#include <sys/sysinfo.h>
#include <sys/utsname.h>
#include <unistd.h>

typedef struct {
    unsigned int dwOSVersionInfoSize;
    unsigned int dwMajorVersion;
    unsigned int dwMinorVersion;
    unsigned int dwBuildNumber;
    unsigned int dwPlatformId;
    char szCSDVersion[128];
} OSVERSIONINFOA;

#define PLATFORM_UNIX 4

int GetVersionExA(OSVERSIONINFOA *vi)
{
    struct utsname u;
    unsigned int major = 0, minor = 0, build = 0;
    if (vi == 0 || vi->dwOSVersionInfoSize < sizeof(OSVERSIONINFOA))
        return 0;
    if (uname(&u) == 0)
        sscanf(u.release, "%u.%u.%u", &major, &minor, &build);
    vi->dwMajorVersion = major;
    vi->dwMinorVersion = minor;
    vi->dwBuildNumber = build;
    vi->dwPlatformId = PLATFORM_UNIX;
    vi->szCSDVersion[0] = 0;
    return 1;
}

typedef struct {
    unsigned int dwLength;
    unsigned int dwMemoryLoad;
    size_t dwTotalPhys;
    size_t dwAvailPhys;
    size_t dwTotalPageFile;
    size_t dwAvailPageFile;
    size_t dwTotalVirtual;
    size_t dwAvailVirtual;
} MEMORYSTATUS;

void GlobalMemoryStatus(MEMORYSTATUS *ms)
{
    struct sysinfo si;
    struct rlimit rl;
    size_t unit, avail = 0, used = 0;
    long pages = 0;
    FILE *f;
    char line[128];
    memset(ms, 0, sizeof *ms);
    ms->dwLength = sizeof *ms;
    if (sysinfo(&si) != 0)
        return;
    unit = si.mem_unit ? si.mem_unit : 1;
    /* Available physical memory as the kernel counts it (MemAvailable), else free and buffers. */
    avail = (si.freeram + si.bufferram) * unit;
    if ((f = fopen("/proc/meminfo", "r")) != 0) {
        while (fgets(line, sizeof line, f))
            if (sscanf(line, "MemAvailable: %zu kB", &avail) == 1) {
                avail *= 1024;
                break;
            }
        fclose(f);
    }
    ms->dwTotalPhys = si.totalram * unit;
    ms->dwAvailPhys = avail;
    ms->dwMemoryLoad = ms->dwTotalPhys ? (unsigned int)(100 - avail / (ms->dwTotalPhys / 100 + 1)) : 0;
    ms->dwTotalPageFile = ms->dwTotalPhys + si.totalswap * unit;
    ms->dwAvailPageFile = avail + si.freeswap * unit;
    ms->dwTotalVirtual = (size_t)1 << 47;
    if (getrlimit(RLIMIT_AS, &rl) == 0 && rl.rlim_cur != RLIM_INFINITY && rl.rlim_cur < ms->dwTotalVirtual)
        ms->dwTotalVirtual = rl.rlim_cur;
    if ((f = fopen("/proc/self/statm", "r")) != 0) {
        if (fscanf(f, "%ld", &pages) == 1)
            used = (size_t)pages * (size_t)sysconf(_SC_PAGESIZE);
        fclose(f);
    }
    ms->dwAvailVirtual = used < ms->dwTotalVirtual ? ms->dwTotalVirtual - used : 0;
}
