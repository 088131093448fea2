/*
 * Stand-in for two Windows calls that the program makes through Declare/DllImport and that do not
 * exist under Mono on Linux:
 *   kernel32.dll  GetVolumeInformation       (the volume serial the hardware and licence checks store)
 *   wininet.dll   InternetGetConnectedState  (the connection-state flags)
 * Mono reaches this library through the dllmap lines of src/App.config (Principale.exe.config).
 * The build (src/Principale.vbproj, target Win32StandIn) compiles it with gcc into libwin32shim.so
 * beside Principale.exe.
 *
 * Both answer from this machine:
 * - the serial comes from the id (f_fsid, derived from the UUID on ext4/btrfs) of the file system that
 *   holds the program, so it stays the same from start to start and differs from machine to machine;
 *   it is never 0 and never the serial that the program's controlli treats as special;
 * - the connection state comes from whether a default route exists on an interface other than lo.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <sys/stat.h>
#include <sys/statvfs.h>
#include <sys/vfs.h>

/* File system flags and wininet flags as Windows defines them. */
#define FILE_CASE_SENSITIVE_SEARCH 0x00000001u
#define FILE_CASE_PRESERVED_NAMES 0x00000002u
#define FILE_READ_ONLY_VOLUME 0x00080000u
#define INTERNET_CONNECTION_LAN 0x02u
#define INTERNET_RAS_INSTALLED 0x10u
#define INTERNET_CONNECTION_CONFIGURED 0x40u

/* The serial that controlli (src/Principale.23.vb) treats as special: never given out. */
#define SPECIAL_SERIAL 543888983u

static uint32_t fnv1a(const unsigned char *p, size_t n, uint32_t h)
{
    while (n--) {
        h ^= *p++;
        h *= 16777619u;
    }
    return h;
}

static void put_empty(char *buf, int size)
{
    if (buf && size > 0)
        buf[0] = '\0';
}

/* The folder of this library, which the build puts beside Principale.exe. */
static const char *program_path(void)
{
    static char path[4096];
    Dl_info info;
    char *slash;
    if (dladdr((void *)program_path, &info) && info.dli_fname && info.dli_fname[0] == '/') {
        snprintf(path, sizeof path, "%s", info.dli_fname);
        slash = strrchr(path, '/');
        if (slash && slash != path)
            *slash = '\0';
        return path;
    }
    return ".";
}

/*
 * Every drive letter the program asks for (it asks for C:\) stands for the file system that holds the
 * program. The label and file system name are not read by the program: both come back empty.
 */
int GetVolumeInformation(const char *lpRootPathName, char *lpVolumeNameBuffer, int nVolumeNameSize,
                         uint32_t *lpVolumeSerialNumber, uint32_t *lpMaximumComponentLength,
                         uint32_t *lpFileSystemFlags, char *lpFileSystemNameBuffer,
                         int nFileSystemNameSize)
{
    const char *path = program_path();
    struct statfs fs;
    struct stat st;
    unsigned char id[sizeof fs.f_fsid + sizeof st.st_dev];
    size_t n;
    uint32_t serial, salt = 0;
    (void)lpRootPathName;

    if (statfs(path, &fs) != 0 || stat(path, &st) != 0)
        return 0;
    memcpy(id, &fs.f_fsid, sizeof fs.f_fsid);
    n = sizeof fs.f_fsid;
    /* A file system that reports no id (0) is told apart by its device number instead. */
    if (fs.f_fsid.__val[0] == 0 && fs.f_fsid.__val[1] == 0) {
        memcpy(id + n, &st.st_dev, sizeof st.st_dev);
        n += sizeof st.st_dev;
    }
    do {
        serial = fnv1a(id, n, 2166136261u ^ salt++);
    } while (serial == 0 || serial == SPECIAL_SERIAL);

    if (lpVolumeSerialNumber)
        *lpVolumeSerialNumber = serial;
    if (lpMaximumComponentLength)
        *lpMaximumComponentLength = (uint32_t)fs.f_namelen;
    if (lpFileSystemFlags)
        *lpFileSystemFlags = FILE_CASE_SENSITIVE_SEARCH | FILE_CASE_PRESERVED_NAMES |
                             ((fs.f_flags & ST_RDONLY) ? FILE_READ_ONLY_VOLUME : 0);
    put_empty(lpVolumeNameBuffer, nVolumeNameSize);
    put_empty(lpFileSystemNameBuffer, nFileSystemNameSize);
    return 1;
}

/* True when /proc/net/route or /proc/net/ipv6_route holds a default route that is up, not a reject
 * route, on an interface other than lo. */
static int default_route(void)
{
    char line[512], iface[64], dest[64];
    unsigned int flags, mask, plen;
    int found = 0;
    FILE *f = fopen("/proc/net/route", "r");
    if (f) {
        while (!found && fgets(line, sizeof line, f))
            if (sscanf(line, "%63s %63s %*s %x %*s %*s %*s %x", iface, dest, &flags, &mask) == 4 &&
                strcmp(dest, "00000000") == 0 && mask == 0 && (flags & 0x1) && !(flags & 0x200) &&
                strcmp(iface, "lo") != 0)
                found = 1;
        fclose(f);
    }
    f = fopen("/proc/net/ipv6_route", "r");
    if (f) {
        while (!found && fgets(line, sizeof line, f))
            if (sscanf(line, "%63s %x %*s %*s %*s %*s %*s %*s %x %63s", dest, &plen, &flags, iface) == 4 &&
                plen == 0 && strspn(dest, "0") == 32 && (flags & 0x1) && !(flags & 0x200) &&
                strcmp(iface, "lo") != 0)
                found = 1;
        fclose(f);
    }
    return found;
}

/* Connected: TRUE with LAN | RAS installed | configured (82). Not connected: FALSE with RAS installed. */
int InternetGetConnectedState(uint32_t *lpdwFlags, uint32_t dwReserved)
{
    int up = default_route();
    (void)dwReserved;
    if (lpdwFlags)
        *lpdwFlags = up ? INTERNET_CONNECTION_LAN | INTERNET_RAS_INSTALLED | INTERNET_CONNECTION_CONFIGURED
                        : INTERNET_RAS_INSTALLED;
    return up;
}
