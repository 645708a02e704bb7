/*
 * Stand-in for the Windows shell helper DLL shlwapi.dll: the one entry point the IDE declares,
 * PathRelativePathTo (006_ADbasic6/src/ADbasic6/FProject.vb, <DllImport("shlwapi.dll")>), which
 * the project list uses to show and save its entries relative to the project file.
 *
 * A plain shared library (libshlwapi.so), mapped to the DLL name by the dllmap in the IDE's
 * ADbasic6.exe.config.  Strings come as char* (the declaration's default ANSI marshalling).
 *
 * PathRelativePathTo(out, from, attrFrom, to, attrTo) writes the way from `from` to `to` into
 * `out` (at most MAX_PATH characters), as Windows does: a `from` without FILE_ATTRIBUTE_DIRECTORY
 * stands for its folder; folders are told apart by "\" or "/" and compared without regard to
 * case; the result joins its parts with "\" (".\src", "..", "..\lib").  It returns 0 (and an
 * empty `out`) when the two paths have no common root.
 */
#include <string.h>
#include <strings.h>

#define MAX_PATH 260
#define FILE_ATTRIBUTE_DIRECTORY 0x10
#define MAX_PARTS 130

static int is_sep(char c) { return c == '\\' || c == '/'; }

/* Splits a path into its folder and file names: start and length of each. */
static int split(const char *p, const char **part, int *len)
{
    int n = 0;
    while (*p && n < MAX_PARTS) {
        while (is_sep(*p)) p++;
        if (!*p) break;
        part[n] = p;
        while (*p && !is_sep(*p)) p++;
        len[n] = (int)(p - part[n]);
        n++;
    }
    return n;
}

static int append(char *out, size_t *used, const char *s, size_t n)
{
    if (*used + n >= MAX_PATH) return 0;
    memcpy(out + *used, s, n);
    *used += n;
    out[*used] = '\0';
    return 1;
}

__attribute__((visibility("default")))
int PathRelativePathTo(char *out, const char *from, int attrFrom, const char *to, int attrTo)
{
    const char *fp[MAX_PARTS], *tp[MAX_PARTS];
    int fl[MAX_PARTS], tl[MAX_PARTS];
    int nf, nt, same = 0, i;
    size_t used = 0;

    if (!out || !from || !to) return 0;
    *out = '\0';
    nf = split(from, fp, fl);
    nt = split(to, tp, tl);
    if (!(attrFrom & FILE_ATTRIBUTE_DIRECTORY) && nf > 0) nf--;
    /* A file name at the end of `to` is kept in the result but never matched against a folder. */
    int ntFolders = (!(attrTo & FILE_ATTRIBUTE_DIRECTORY) && nt > 0) ? nt - 1 : nt;
    while (same < nf && same < ntFolders && fl[same] == tl[same] &&
           strncasecmp(fp[same], tp[same], (size_t)fl[same]) == 0)
        same++;
    /* Without a common first part only two paths from the same root ("\" or "/") are related. */
    if (same == 0 && !(is_sep(*from) && is_sep(*to))) return 0;

    if (same == nf && !append(out, &used, ".", 1)) goto too_long;
    for (i = same; i < nf; i++)
        if ((used && !append(out, &used, "\\", 1)) || !append(out, &used, "..", 2)) goto too_long;
    for (i = same; i < nt; i++)
        if (!append(out, &used, "\\", 1) || !append(out, &used, tp[i], (size_t)tl[i])) goto too_long;
    return 1;

too_long:
    *out = '\0';
    return 0;
}
