/*
 * Stand-in for Windows' kernel32.dll CopyFile, for running the program under Mono on Linux.
 * Mono maps kernel32.dll to its own process, so this library, loaded with LD_PRELOAD, provides
 * the symbol. Build: gcc -shared -fPIC -o stubs/kernel32.so stubs/kernel32.c
 *
 * The paths arrive as UTF-8 with the "\\?\" long-path prefix and "\" separators. On return,
 * errno holds the Windows error code that the caller reads through Err.LastDllError.
 */
#include <errno.h>
#include <fcntl.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

#define ERROR_FILE_NOT_FOUND 2
#define ERROR_PATH_NOT_FOUND 3
#define ERROR_ACCESS_DENIED 5
#define ERROR_GEN_FAILURE 31
#define ERROR_FILE_EXISTS 80

static char *unix_path(const char *path)
{
    char *copy, *p;
    if (strncmp(path, "\\\\?\\", 4) == 0)
        path += 4;
    copy = strdup(path);
    for (p = copy; *p; p++)
        if (*p == '\\')
            *p = '/';
    return copy;
}

static int windows_error(int unix_errno, int not_found)
{
    switch (unix_errno) {
    case ENOENT:
    case ENOTDIR:
        return not_found;
    case EACCES:
    case EPERM:
    case EROFS:
    case EISDIR:
        return ERROR_ACCESS_DENIED;
    case EEXIST:
        return ERROR_FILE_EXISTS;
    default:
        return ERROR_GEN_FAILURE;
    }
}

static int copy_file(const char *from, const char *to, int fail_if_exists)
{
    char buffer[65536];
    struct stat info;
    struct timespec times[2];
    ssize_t n = 0;
    int in, out, error = 0;

    in = open(from, O_RDONLY);
    if (in < 0)
        return windows_error(errno, ERROR_FILE_NOT_FOUND);
    if (fstat(in, &info) < 0) {
        error = windows_error(errno, ERROR_FILE_NOT_FOUND);
        close(in);
        return error;
    }
    out = open(to, O_WRONLY | O_CREAT | O_TRUNC | (fail_if_exists ? O_EXCL : 0), info.st_mode & 0777);
    if (out < 0) {
        error = windows_error(errno, ERROR_PATH_NOT_FOUND);
        close(in);
        return error;
    }
    while ((n = read(in, buffer, sizeof buffer)) > 0) {
        if (write(out, buffer, n) != n) {
            n = -1;
            break;
        }
    }
    if (n < 0)
        error = ERROR_GEN_FAILURE;
    /* Windows keeps the source's last write time on the copy. */
    times[0] = info.st_atim;
    times[1] = info.st_mtim;
    if (!error && futimens(out, times) < 0)
        error = ERROR_GEN_FAILURE;
    if (close(out) < 0 && !error)
        error = ERROR_GEN_FAILURE;
    close(in);
    return error;
}

int CopyFile(const char *lpExistingFileName, const char *lpNewFileName, int bFailIfExists)
{
    char *from = unix_path(lpExistingFileName);
    char *to = unix_path(lpNewFileName);
    int error = copy_file(from, to, bFailIfExists);
    free(from);
    free(to);
    errno = error;
    return error == 0;
}
