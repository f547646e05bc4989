/* Stand-in for SHFileOperationA of shell32, as 002_DorlaNor's modCopyUsingWindows calls it:
 * FO_COPY of the first path in pFrom to the first path in pTo, making missing folders and
 * overwriting the target. Returns 0 on success and nonzero on failure. Mono marshals the
 * structure's strings as UTF-8 char*; a backslash in a Windows path is a slash here. */
#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define FO_COPY 2

typedef struct {
    int hwnd;
    int wFunc;
    const char *pFrom;
    const char *pTo;
    short fFlags;
    int fAnyOperationsAborted;
    int hNameMappings;
    const char *lpszProgressTitle;
} SHFILEOPSTRUCT;

static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static void make_parent_folders(char *path)
{
    char *c;
    for (c = path + 1; *c; c++)
        if (*c == '/') { *c = '\0'; mkdir(path, 0777); *c = '/'; }
}

int SHFileOperationA(SHFILEOPSTRUCT *op)
{
    char *from, *to, buf[65536];
    FILE *in, *out = NULL;
    size_t n;
    int result = 0;
    if (op->wFunc != FO_COPY || !op->pFrom || !op->pTo) return 1;
    from = unix_path(op->pFrom);
    to = unix_path(op->pTo);
    in = fopen(from, "rb");
    if (in) {
        make_parent_folders(to);
        out = fopen(to, "wb");
    }
    if (!in || !out) result = errno ? errno : 1;
    while (!result && (n = fread(buf, 1, sizeof buf, in)) > 0)
        if (fwrite(buf, 1, n, out) != n) result = errno ? errno : 1;
    if (in && ferror(in)) result = 1;
    if (out && fclose(out) != 0 && !result) result = errno ? errno : 1;
    if (in) fclose(in);
    free(from);
    free(to);
    return result;
}
