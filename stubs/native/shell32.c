/* Stand-in for the Windows shell library shell32.dll (not to be had here), holding only the
 * functions that the program's jobs reach and Mono lacks, each doing this machine's nearest
 * real work:
 *   SHGetFileInfoA   - file and folder icons (placeholder art) and type names,
 *   ExtractIconExA   - the shell's own stock icons (documents and applications, folders, the
 *                      computer); other files hold no icons here,
 *   SHFileOperationA - copy, move, rename and delete of local files, delete with undo going to
 *                      the desktop's trash can (freedesktop.org trash folder); there is no
 *                      confirmation to show, so a file that stands in the way is replaced, as
 *                      when the user answers Yes,
 *   ShellExecuteEx, OpenAs_RunDLL - handed on to this machine's opener command (xdg-open, or
 *                      else the stand-in command "explorer" on the PATH); the "properties"
 *                      verb has no handler here and fails as an unassociated verb does.
 * Structures have their 64-bit Windows layout. Strings come as Mono passes ANSI strings on
 * Linux: UTF-8. Paths come in Windows form ("C:\dir\file", or Mono's "/dir\file"): backslashes
 * become slashes and a drive letter is dropped, as MONO_IOMAP does for the program's own file
 * calls.
 *
 * Icon handles: under Mono, Icon.FromHandle reads a handle back through libgdiplus
 * (GdipCreateBitmapFromHICON), which takes it for a GpImage* and clones it. So an HICON here is
 * a bitmap made by libgdiplus itself (the copy that Mono loads). As on Windows, each call hands
 * out a new handle that the caller owns; freeing one (DestroyIcon) would be GdipDisposeImage. */
#define _GNU_SOURCE
#include <ctype.h>
#include <dirent.h>
#include <errno.h>
#include <fcntl.h>
#include <ftw.h>
#include <glob.h>
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <time.h>
#include <unistd.h>

/* ---- libgdiplus (linked) ---- */
typedef void GpImage;
int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, unsigned char *scan0, GpImage **bitmap);
int GdipBitmapSetPixel(GpImage *bitmap, int x, int y, unsigned int argb);
#define PixelFormat32bppARGB 0x0026200A

enum icon_art { ART_DOCUMENT, ART_FOLDER, ART_COMPUTER };

/* Plain placeholder art of size x size pixels, transparent around: a page with a folded corner,
 * a folder, a monitor. Returns 0 when libgdiplus can't make the bitmap. */
static void *make_icon(enum icon_art art, int size)
{
    GpImage *bmp = 0;
    int x, y, u = size / 16;
    if (GdipCreateBitmapFromScan0(size, size, 0, PixelFormat32bppARGB, 0, &bmp) != 0)
        return 0;
    for (y = 0; y < size; y++)
        for (x = 0; x < size; x++) {
            unsigned int c = 0;
            if (art == ART_DOCUMENT) {
                int l = 3 * u, r = 13 * u - 1, t = u, b = 15 * u - 1, f = 4 * u; /* f: folded corner */
                int dx = x - (r - f), dy = y - t;
                if (x >= l && x <= r && y >= t && y <= b && dx <= dy) {
                    int fold = dx >= 0 && dy <= f;
                    if (x == l || x == r || y == t || y == b || dx == dy || (fold && (dx == 0 || dy == f)))
                        c = 0xFF606060;
                    else
                        c = fold ? 0xFFD0D0D0 : 0xFFFFFFFF;
                }
            } else if (art == ART_FOLDER) {
                int l = u, r = 15 * u - 1, t = 5 * u, b = 13 * u - 1;
                if (x >= l && x <= 7 * u && y >= 3 * u && y < t)
                    c = (x == l || x == 7 * u || y == 3 * u) ? 0xFF9A7000 : 0xFFE8B830;
                if (x >= l && x <= r && y >= t && y <= b)
                    c = (x == l || x == r || y == t || y == b) ? 0xFF9A7000 : 0xFFF5CC50;
            } else {
                if (x >= u && x <= 15 * u - 1 && y >= 2 * u && y <= 11 * u - 1)
                    c = (x == u || x == 15 * u - 1 || y == 2 * u || y == 11 * u - 1) ? 0xFF404040
                      : (x > 2 * u && x < 14 * u - 1 && y > 3 * u && y < 10 * u - 1) ? 0xFF3070C0 : 0xFFB0B0B0;
                if (x >= 7 * u && x < 9 * u && y >= 11 * u && y < 13 * u)
                    c = 0xFF808080;
                if (x >= 4 * u && x < 12 * u && y >= 13 * u && y <= 14 * u)
                    c = 0xFF606060;
            }
            if (c)
                GdipBitmapSetPixel(bmp, x, y, c);
        }
    return bmp;
}

/* "C:\dir\file" or "/dir\file\" -> "/dir/file". */
static void to_unix(const char *in, char *out, size_t n)
{
    size_t i = 0;
    if (in == 0)
        in = "";
    if (isalpha((unsigned char)in[0]) && in[1] == ':')
        in += 2;
    for (; *in && i + 1 < n; in++)
        out[i++] = *in == '\\' ? '/' : *in;
    while (i > 1 && out[i - 1] == '/')
        i--;
    out[i] = 0;
    if (i == 0 && n > 1)
        strcpy(out, "/");
}

static const char *base_name(const char *p)
{
    const char *s = strrchr(p, '/');
    return s && s[1] ? s + 1 : p;
}

/* ---- SHGetFileInfoA ---- */
#define SHGFI_SMALLICON 0x1
#define SHGFI_USEFILEATTRIBUTES 0x10
#define SHGFI_ICON 0x100
#define SHGFI_DISPLAYNAME 0x200
#define SHGFI_TYPENAME 0x400
#define FILE_ATTRIBUTE_DIRECTORY 0x10

typedef struct {
    void *hIcon;
    int iIcon;
    unsigned int dwAttributes;
    char szDisplayName[260];
    char szTypeName[80];
} SHFILEINFOA;

unsigned long SHGetFileInfoA(const char *pszPath, unsigned int dwFileAttributes, SHFILEINFOA *psfi,
                             unsigned int cbFileInfo, unsigned int uFlags)
{
    char path[PATH_MAX];
    int isdir;
    to_unix(pszPath, path, sizeof path);
    if (uFlags & SHGFI_USEFILEATTRIBUTES) {
        isdir = (dwFileAttributes & FILE_ATTRIBUTE_DIRECTORY) != 0;
    } else {
        struct stat st;
        if (stat(path, &st) != 0)
            return 0;
        isdir = S_ISDIR(st.st_mode);
    }
    if (psfi == 0)
        return 1;
    if (uFlags & SHGFI_ICON) {
        psfi->hIcon = make_icon(isdir ? ART_FOLDER : ART_DOCUMENT, (uFlags & SHGFI_SMALLICON) ? 16 : 32);
        psfi->iIcon = isdir ? 3 : 0;
        if (psfi->hIcon == 0)
            return 0;
    }
    /* The names are inline arrays: written only when asked for and when the caller's block holds
     * them. */
    if ((uFlags & (SHGFI_DISPLAYNAME | SHGFI_TYPENAME)) && cbFileInfo >= sizeof(SHFILEINFOA)) {
        if (uFlags & SHGFI_DISPLAYNAME)
            snprintf(psfi->szDisplayName, sizeof psfi->szDisplayName, "%s", base_name(path));
        if (uFlags & SHGFI_TYPENAME) {
            const char *dot = strrchr(base_name(path), '.');
            if (isdir)
                strcpy(psfi->szTypeName, "File Folder");
            else if (dot && dot[1]) {
                int i;
                snprintf(psfi->szTypeName, sizeof psfi->szTypeName, "%.70s File", dot + 1);
                for (i = 0; psfi->szTypeName[i] != ' '; i++)
                    psfi->szTypeName[i] = (char)toupper((unsigned char)psfi->szTypeName[i]);
            } else
                strcpy(psfi->szTypeName, "File");
        }
    }
    return 1;
}

/* ---- ExtractIconExA ---- */
/* The shell's stock icons by index: 3 and 4 folders, 15 and 16 the computer, 2 applications
 * (drawn as a document here), the rest documents. Other files hold no icons here. */
unsigned int ExtractIconExA(const char *lpszFile, int nIconIndex, void **phiconLarge, void **phiconSmall,
                            unsigned int nIcons)
{
    char path[PATH_MAX];
    unsigned int i;
    to_unix(lpszFile, path, sizeof path);
    if (strcasecmp(base_name(path), "shell32.dll") != 0)
        return 0;
    if (nIconIndex == -1 && phiconLarge == 0 && phiconSmall == 0)
        return 17;
    for (i = 0; i < nIcons; i++) {
        int n = nIconIndex + (int)i;
        enum icon_art art = (n == 3 || n == 4) ? ART_FOLDER : (n == 15 || n == 16) ? ART_COMPUTER : ART_DOCUMENT;
        if (phiconLarge)
            phiconLarge[i] = make_icon(art, 32);
        if (phiconSmall)
            phiconSmall[i] = make_icon(art, 16);
    }
    return nIcons;
}

/* ---- SHFileOperationA ---- */
#define FO_MOVE 1
#define FO_COPY 2
#define FO_DELETE 3
#define FO_RENAME 4
#define FOF_MULTIDESTFILES 0x1
#define FOF_ALLOWUNDO 0x40
#define DE_SAMEFILE 0x71
#define DE_DESTSUBTREE 0x76

typedef struct {
    void *hwnd;
    unsigned int wFunc;
    const char *pFrom;
    const char *pTo;
    unsigned short fFlags;
    int fAnyOperationsAborted;
    void *hNameMappings;
    const char *lpszProgressTitle;
} SHFILEOPSTRUCTA;

/* errno as the Windows error code that the shell would give. */
static int win_error(void)
{
    switch (errno) {
    case ENOENT: case ENOTDIR: return 2;    /* ERROR_FILE_NOT_FOUND */
    case EACCES: case EPERM: case EROFS: return 5; /* ERROR_ACCESS_DENIED */
    case EEXIST: case ENOTEMPTY: return 183; /* ERROR_ALREADY_EXISTS */
    case ENOSPC: return 112;                /* ERROR_DISK_FULL */
    default: return 0x10000;                /* DE_ERROR_MAX: unknown error */
    }
}

static int copy_tree(const char *src, const char *dst)
{
    struct stat st;
    if (lstat(src, &st) != 0)
        return -1;
    if (S_ISDIR(st.st_mode)) {
        DIR *d;
        struct dirent *e;
        int rc = 0;
        if (mkdir(dst, st.st_mode & 07777) != 0 && errno != EEXIST)
            return -1;
        if ((d = opendir(src)) == 0)
            return -1;
        while (rc == 0 && (e = readdir(d)) != 0) {
            char s[PATH_MAX], t[PATH_MAX];
            if (strcmp(e->d_name, ".") == 0 || strcmp(e->d_name, "..") == 0)
                continue;
            snprintf(s, sizeof s, "%s/%s", src, e->d_name);
            snprintf(t, sizeof t, "%s/%s", dst, e->d_name);
            rc = copy_tree(s, t);
        }
        closedir(d);
        return rc;
    }
    if (S_ISLNK(st.st_mode)) {
        char target[PATH_MAX];
        ssize_t len = readlink(src, target, sizeof target - 1);
        if (len < 0)
            return -1;
        target[len] = 0;
        unlink(dst);
        return symlink(target, dst);
    } else {
        /* A file: its bytes, mode and modification time, as the shell's copy keeps them. */
        char buf[65536];
        ssize_t r;
        int in, out, rc = 0;
        struct timespec times[2];
        if ((in = open(src, O_RDONLY)) < 0)
            return -1;
        if ((out = open(dst, O_WRONLY | O_CREAT | O_TRUNC, st.st_mode & 07777)) < 0) {
            close(in);
            return -1;
        }
        while (rc == 0 && (r = read(in, buf, sizeof buf)) != 0) {
            ssize_t done = 0;
            if (r < 0)
                rc = -1;
            while (rc == 0 && done < r) {
                ssize_t w = write(out, buf + done, (size_t)(r - done));
                if (w < 0)
                    rc = -1;
                else
                    done += w;
            }
        }
        times[0] = st.st_atim;
        times[1] = st.st_mtim;
        futimens(out, times);
        if (close(out) != 0)
            rc = -1;
        close(in);
        return rc;
    }
}

static int remove_one(const char *p, const struct stat *st, int type, struct FTW *f)
{
    (void)st; (void)type; (void)f;
    return remove(p);
}

static int remove_tree(const char *path)
{
    return nftw(path, remove_one, 16, FTW_DEPTH | FTW_PHYS);
}

static int make_dirs(const char *path)
{
    char p[PATH_MAX];
    char *s;
    snprintf(p, sizeof p, "%s", path);
    for (s = p + 1; *s; s++)
        if (*s == '/') {
            *s = 0;
            mkdir(p, 0700);
            *s = '/';
        }
    return mkdir(p, 0700) == 0 || errno == EEXIST ? 0 : -1;
}

/* Delete with undo: into the trash can of the freedesktop.org trash specification
 * ($XDG_DATA_HOME/Trash, files/ and info/). Where it can't go there (another file system), it
 * is deleted for good, as the Recycle Bin does with what it can't hold. */
static int to_trash(const char *path)
{
    char home[PATH_MAX], files[PATH_MAX], info[PATH_MAX], name[NAME_MAX + 1], abs[PATH_MAX] = "";
    const char *xdg = getenv("XDG_DATA_HOME"), *h = getenv("HOME");
    int n, fd = -1;
    struct stat st;
    if (lstat(path, &st) != 0)
        return -1;
    if (xdg && *xdg)
        snprintf(home, sizeof home, "%s/Trash", xdg);
    else
        snprintf(home, sizeof home, "%s/.local/share/Trash", h ? h : "");
    snprintf(files, sizeof files, "%s/files", home);
    snprintf(info, sizeof info, "%s/info", home);
    if (path[0] == '/')
        snprintf(abs, sizeof abs, "%s", path);
    else if (getcwd(abs, sizeof abs) != 0)
        snprintf(abs + strlen(abs), sizeof abs - strlen(abs), "/%s", path);
    if (make_dirs(files) == 0 && make_dirs(info) == 0) {
        for (n = 1; n < 1000 && fd < 0; n++) {
            char ipath[PATH_MAX], fpath[PATH_MAX];
            if (n == 1)
                snprintf(name, sizeof name, "%s", base_name(abs));
            else
                snprintf(name, sizeof name, "%s.%d", base_name(abs), n);
            snprintf(ipath, sizeof ipath, "%s/%s.trashinfo", info, name);
            snprintf(fpath, sizeof fpath, "%s/%s", files, name);
            if (access(fpath, F_OK) == 0)
                continue;
            fd = open(ipath, O_WRONLY | O_CREAT | O_EXCL, 0600);
            if (fd >= 0) {
                FILE *f = fdopen(fd, "w");
                char date[32];
                const char *c;
                time_t now = time(0);
                strftime(date, sizeof date, "%Y-%m-%dT%H:%M:%S", localtime(&now));
                fputs("[Trash Info]\nPath=", f);
                for (c = abs; *c; c++)
                    if (isalnum((unsigned char)*c) || strchr("/-_.~", *c))
                        fputc(*c, f);
                    else
                        fprintf(f, "%%%02X", (unsigned char)*c);
                fprintf(f, "\nDeletionDate=%s\n", date);
                fclose(f);
                if (rename(path, fpath) == 0)
                    return 0;
                unlink(ipath);
            }
        }
    }
    return remove_tree(path);
}

/* One source to one destination. */
static int file_op(unsigned int func, const char *src, const char *dst)
{
    size_t n = strlen(src);
    if (strcmp(src, dst) == 0)
        return DE_SAMEFILE;
    if (strncmp(src, dst, n) == 0 && dst[n] == '/')
        return DE_DESTSUBTREE;
    if (func == FO_RENAME) {
        if (access(dst, F_OK) == 0)
            return 183; /* ERROR_ALREADY_EXISTS */
        return rename(src, dst) == 0 ? 0 : win_error();
    }
    if (func == FO_MOVE) {
        /* Within one file system a rename; else, or onto a folder that holds files, a copy that
         * merges, then the source goes. */
        if (rename(src, dst) == 0)
            return 0;
        if (errno != EXDEV && errno != ENOTEMPTY && errno != EEXIST)
            return win_error();
    }
    if (copy_tree(src, dst) != 0)
        return win_error();
    if (func == FO_MOVE && remove_tree(src) != 0)
        return win_error();
    return 0;
}

int SHFileOperationA(SHFILEOPSTRUCTA *op)
{
    const char *from, *to = op->pTo;
    int rc = 0;
    op->fAnyOperationsAborted = 0;
    if (op->pFrom == 0)
        return 0x7C; /* DE_INVALIDFILES */
    for (from = op->pFrom; rc == 0 && *from; from += strlen(from) + 1) {
        char pattern[PATH_MAX], dest[PATH_MAX];
        glob_t g;
        size_t i, len;
        int many;
        struct stat st;
        to_unix(from, pattern, sizeof pattern);
        /* Windows' "*.*" is every name, with a dot or not. */
        len = strlen(pattern);
        if (len >= 3 && strcmp(pattern + len - 3, "*.*") == 0)
            pattern[len - 2] = 0;
        if (strpbrk(base_name(pattern), "*?") == 0) {
            if (lstat(pattern, &st) != 0)
                return 2; /* ERROR_FILE_NOT_FOUND */
            g.gl_pathc = 1;
            g.gl_pathv = 0;
        } else if (glob(pattern, GLOB_PERIOD, 0, &g) != 0)
            return 2;
        many = g.gl_pathv != 0;
        if (op->wFunc != FO_DELETE) {
            if (to == 0 || *to == 0) {
                if (g.gl_pathv)
                    globfree(&g);
                return 0x7C;
            }
            to_unix(to, dest, sizeof dest);
            /* Into a folder that stands there, or, for several sources, that is made. */
            if (many && op->wFunc != FO_RENAME && stat(dest, &st) != 0)
                make_dirs(dest);
            many = op->wFunc != FO_RENAME && stat(dest, &st) == 0 && S_ISDIR(st.st_mode);
        }
        for (i = 0; rc == 0 && i < g.gl_pathc; i++) {
            const char *src = g.gl_pathv ? g.gl_pathv[i] : pattern;
            const char *b = base_name(src);
            if (strcmp(b, ".") == 0 || strcmp(b, "..") == 0)
                continue;
            if (op->wFunc == FO_DELETE) {
                if ((op->fFlags & FOF_ALLOWUNDO) ? to_trash(src) != 0 : remove_tree(src) != 0)
                    rc = win_error();
            } else if (many) {
                char t[PATH_MAX];
                snprintf(t, sizeof t, "%s/%s", dest, b);
                rc = file_op(op->wFunc, src, t);
            } else
                rc = file_op(op->wFunc, src, dest);
        }
        if (g.gl_pathv)
            globfree(&g);
        if (to && (op->fFlags & FOF_MULTIDESTFILES) && *to)
            to += strlen(to) + 1;
    }
    return rc;
}

/* ---- ShellExecuteEx, OpenAs_RunDLL ---- */
#define SE_ERR_NOASSOC 31

typedef struct {
    unsigned int cbSize;
    unsigned int fMask;
    void *hwnd;
    const char *lpVerb;
    const char *lpFile;
    const char *lpParameters;
    const char *lpDirectory;
    int nShow;
    void *hInstApp;
    void *lpIDList;
    const char *lpClass;
    void *hkeyClass;
    unsigned int dwHotKey;
    void *hIcon;
    void *hProcess;
} SHELLEXECUTEINFOA;

static int on_path(const char *cmd)
{
    const char *p = getenv("PATH");
    while (p && *p) {
        char full[PATH_MAX];
        size_t n = strcspn(p, ":");
        snprintf(full, sizeof full, "%.*s/%s", (int)n, p, cmd);
        if (access(full, X_OK) == 0)
            return 1;
        p += n + (p[n] == ':');
    }
    return 0;
}

/* Opens a file or URL with this machine's opener, detached. 0 when there is none. */
static int hand_on(const char *file)
{
    char path[PATH_MAX];
    const char *cmd = on_path("xdg-open") ? "xdg-open" : on_path("explorer") ? "explorer" : 0;
    pid_t pid;
    if (cmd == 0 || file == 0 || *file == 0)
        return 0;
    if (strstr(file, "://"))
        snprintf(path, sizeof path, "%s", file);
    else
        to_unix(file, path, sizeof path);
    pid = fork();
    if (pid < 0)
        return 0;
    if (pid == 0) {
        if (fork() == 0) {
            setsid();
            execlp(cmd, cmd, path, (char *)0);
        }
        _exit(0);
    }
    waitpid(pid, 0, 0);
    return 1;
}

/* The ANSI form, under the plain name that shell32 also exports and the program declares. */
int ShellExecuteEx(SHELLEXECUTEINFOA *sei)
{
    const char *verb = sei->lpVerb;
    /* hProcess stays as given: no process handle is made here. */
    if ((verb == 0 || *verb == 0 || strcasecmp(verb, "open") == 0) && hand_on(sei->lpFile)) {
        sei->hInstApp = (void *)33; /* above 32: success */
        return 1;
    }
    sei->hInstApp = (void *)SE_ERR_NOASSOC;
    return 0;
}

/* The "Open With" chooser: there is none here, so the file goes to the opener. */
void OpenAs_RunDLL(void *hwnd, void *hinst, const char *lpszCmdLine, int nCmdShow)
{
    (void)hwnd; (void)hinst; (void)nCmdShow;
    hand_on(lpszCmdLine);
}
