/* Stand-in for Windows' kernel32: reads another process's memory through /proc/PID/mem. */
#include <fcntl.h>
#include <stdio.h>
#include <unistd.h>

/* A handle on the process's memory; 0 on failure. */
int OpenProcess(int access, int inherit, int pid) {
    char path[32];
    int fd;
    snprintf(path, sizeof path, "/proc/%d/mem", pid);
    fd = open(path, O_RDONLY);
    return fd < 0 ? 0 : fd;
}

int ReadProcessMemory(int handle, int address, void *buffer, int size, int *read) {
    ssize_t n = handle ? pread(handle, buffer, size, (unsigned int)address) : -1;
    if (read) *read = n < 0 ? 0 : (int)n;
    return n == size;
}

/* Handle 0 is no handle, as on Windows. */
int CloseHandle(int handle) { return handle && close(handle) == 0; }
