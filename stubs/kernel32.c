/* Stand-in for kernel32's GetTempPathA, which Linux lacks: writes TMPDIR, or else /tmp, with a
   trailing '/' and returns its length; when the buffer is too small it writes nothing and returns
   the size needed, terminating null included. */
#include <stdlib.h>
#include <string.h>

unsigned GetTempPathA(unsigned nBufferLength, char *lpBuffer)
{
    const char *dir = getenv("TMPDIR");
    if (dir == NULL || *dir == '\0')
        dir = "/tmp";
    size_t length = strlen(dir), slash = dir[length - 1] != '/';
    if (length + slash >= nBufferLength)
        return length + slash + 1;
    memcpy(lpBuffer, dir, length);
    strcpy(lpBuffer + length, slash ? "/" : "");
    return length + slash;
}
