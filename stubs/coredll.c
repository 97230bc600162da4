/* Stand-in for coredll, Windows CE's system library, with only the functions that the program's
   P/Invoke declarations call. Built by src/MobileCrossword.vbproj as libcoredll.so and mapped to
   every spelling of "coredll" by the dllmap lines in src/App.config.
   - SHGetSpecialFolderPath gives the user's home folder for every folder asked for.
   - FindWindow finds no window, so SetForegroundWindow is never needed for real.
   - The clipboard keeps one block of text in memory for the life of the process.
   - CreateProcess starts nothing: it reports on standard error what it was asked to start.
   - The registry holds no keys, so the device owner's name is never found.
   - GetFocus and SendMessage stand for the device's edit controls: no control has the focus,
     and a message to none does nothing. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>

#define ERROR_FILE_NOT_FOUND 2
#define LMEM_ZEROINIT 0x40

static void *clipboard_data;
static int clipboard_format;

int SHGetSpecialFolderPath(int hwnd_owner, uint16_t *path, int folder, int create)
{
    const char *home = getenv("HOME");
    int i = 0;
    if (home == NULL)
        return 0;
    /* The caller's buffer holds 255 characters and takes the path as UTF-16. */
    for (; home[i] != 0 && i < 254; i++)
        path[i] = (unsigned char)home[i];
    path[i] = 0;
    return 1;
}

void *FindWindow(const char *class_name, const char *window_name) { return NULL; }

int SetForegroundWindow(void *hwnd) { return 0; }

void *GetFocus(void) { return NULL; }

intptr_t SendMessage(void *hwnd, int msg, int32_t wparam, int32_t lparam) { return 0; }

void *LocalAlloc(int flags, int bytes)
{
    return (flags & LMEM_ZEROINIT) ? calloc(1, bytes) : malloc(bytes);
}

void *LocalFree(void *mem)
{
    free(mem);
    return NULL;
}

int OpenClipboard(void *hwnd_owner) { return 1; }

int CloseClipboard(void) { return 1; }

int EmptyClipboard(void)
{
    free(clipboard_data);
    clipboard_data = NULL;
    return 1;
}

int IsClipboardFormatAvailable(int format)
{
    return clipboard_data != NULL && clipboard_format == format;
}

void *GetClipboardData(int format)
{
    return IsClipboardFormatAvailable(format) ? clipboard_data : NULL;
}

/* The clipboard owns the block from here on, as on the device. */
void *SetClipboardData(int format, void *mem)
{
    if (clipboard_data != mem)
        free(clipboard_data);
    clipboard_data = mem;
    clipboard_format = format;
    return mem;
}

int CreateProcess(const char *image_name, const char *command_line, void *process_attributes,
                  void *thread_attributes, int inherit_handles, int creation_flags, void *environment,
                  void *current_dir, void *startup_info, void *process_information)
{
    fprintf(stderr, "CreateProcess: %s %s\n", image_name, command_line);
    fflush(stderr);
    return 0;
}

int RegOpenKeyExW(int key, const void *sub_key, int options, int sam_desired, int *result)
{
    *result = 0;
    return ERROR_FILE_NOT_FOUND;
}

int RegQueryValueExW(int key, const void *value_name, int reserved, int *type, void *data,
                     int *data_size)
{
    return ERROR_FILE_NOT_FOUND;
}

int RegCloseKey(int key) { return 0; }
