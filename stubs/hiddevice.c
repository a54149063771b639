/* Stand-in for the USB HID display's library (hiddevice). A display with VID v and PID p is plugged
   in while the file vvvv_pppp exists in the folder $HID_DEVICES; each report written to it is
   appended to that file as one line of decimal bytes. */
#include <stdio.h>
#include <stdlib.h>
#include <unistd.h>

/* Whether the display is plugged in; path gets its file. */
static int plugged(char *path, unsigned int vid, unsigned int pid) {
    const char *dir = getenv("HID_DEVICES");
    if (!dir) return 0;
    snprintf(path, 4096, "%s/%04x_%04x", dir, vid & 0xffff, pid & 0xffff);
    return access(path, F_OK) == 0;
}

int HID_DeviceTest(int pid, int vid, short ver, short ind) {
    char path[4096];
    return plugged(path, vid, pid);
}

/* The handle holds the VID and PID; 0 when the display is not plugged in. */
int HID_OpenDevice(int pid, int vid, short ver, short ind) {
    char path[4096];
    return plugged(path, vid, pid) ? (int)((unsigned int)vid << 16 | (pid & 0xffff)) : 0;
}

int HID_WriteDevice(int handle, const unsigned char *buffer, int length) {
    char path[4096];
    FILE *file;
    int i;
    if (!plugged(path, (unsigned int)handle >> 16, handle) || !(file = fopen(path, "a"))) return 0;
    for (i = 0; i < length; i++) fprintf(file, i ? " %u" : "%u", buffer[i]);
    fputc('\n', file);
    fclose(file);
    return 1;
}

/* Holds nothing open. */
int HID_CloseDevice(void *window) { return 1; }
