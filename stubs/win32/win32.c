/* Stand-in for the Windows DLL entry points that the programs' Declare statements call
   (kernel32 GetVolumeInformationA and GetShortPathNameA, user32 SetWindowPos).
   Built into bin/libwin32.so and mapped by <dllmap> in each program's App.config. */
#include <string.h>
#include <sys/statvfs.h>

/* The serial number of the file system that holds "/"; non-zero return as on Windows. */
int GetVolumeInformationA(const char *root, char *name, int name_size, unsigned int *serial,
                          unsigned int *max_component, unsigned int *flags, char *fs_name, int fs_name_size)
{
    struct statvfs st;
    if (statvfs("/", &st) != 0) return 0;
    if (serial) *serial = (unsigned int)st.f_fsid;
    if (max_component) *max_component = (unsigned int)st.f_namemax;
    if (flags) *flags = 0;
    if (name && name_size > 0) name[0] = 0;
    if (fs_name && fs_name_size > 0) fs_name[0] = 0;
    return 1;
}

/* Linux has no short names: the short path is the path itself. Returns the length copied,
   or the buffer length needed (with its terminating zero) when the buffer is too small. */
int GetShortPathNameA(const char *long_path, char *short_path, int buffer_length)
{
    int n;
    if (!long_path) return 0;
    n = (int)strlen(long_path);
    if (!short_path || buffer_length <= n) return n + 1;
    memcpy(short_path, long_path, (size_t)n + 1);
    return n;
}

/* The window is left to the window manager. */
int SetWindowPos(void *hwnd, void *insert_after, int x, int y, int cx, int cy, unsigned int flags)
{
    return 1;
}
