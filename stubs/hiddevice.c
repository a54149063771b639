/* Stand-in for the USB HID display's library (hiddevice). A display with VID v and PID p is plugged
   in while the file vvvv_pppp exists in the folder $HID_DEVICES; each report written to it is
   appended to that file as one line of decimal bytes. */
#include <fcntl.h>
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

/* The handle is the display's file, opened until HID_CloseDevice; 0 when it is not plugged in. */
int HID_OpenDevice(int pid, int vid, short ver, short ind) {
    char path[4096];
    int handle;
    if (!plugged(path, vid, pid) || (handle = open(path, O_WRONLY | O_APPEND)) < 0) return 0;
    return handle;
}

int HID_WriteDevice(int handle, const unsigned char *buffer, int length) {
    char line[4 * length + 1];
    int i, size = 0;
    for (i = 0; i < length; i++) size += sprintf(line + size, i ? " %u" : "%u", buffer[i]);
    line[size++] = '\n';
    return write(handle, line, size) == size;
}

/* 0 is no handle. */
int HID_CloseDevice(int handle) { return handle > 0 && close(handle) == 0; }
