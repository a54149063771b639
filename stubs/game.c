/* Stand-in for the game: maps a page at the address that Timer1_Tick reads, opens an X window with
   the title that Timer1_Tick looks for and its pid in _NET_WM_PID, and stores each integer read from
   standard input there as 4 little-endian bytes. It ends at the end of its input. */
#include <X11/Xlib.h>
#include <X11/Xatom.h>
#include <stdio.h>
#include <sys/mman.h>
#include <unistd.h>

#define ADDRESS 10832052UL

int main(void) {
    unsigned char *page = mmap((void *)(ADDRESS & ~4095UL), 4096, PROT_READ | PROT_WRITE,
                               MAP_PRIVATE | MAP_ANONYMOUS | MAP_FIXED, -1, 0);
    unsigned char *speed = page + (ADDRESS & 4095);
    Display *display = XOpenDisplay(NULL);
    Window window;
    long pid = getpid(), value;
    int i;
    if (page == MAP_FAILED || !display) return 1;
    window = XCreateSimpleWindow(display, DefaultRootWindow(display), 0, 0, 200, 50, 0, 0, 0);
    XStoreName(display, window, "GTA: San Andreas");
    XChangeProperty(display, window, XInternAtom(display, "_NET_WM_PID", False), XA_CARDINAL, 32,
                    PropModeReplace, (unsigned char *)&pid, 1);
    XMapWindow(display, window);
    XFlush(display);
    while (scanf("%ld", &value) == 1)
        for (i = 0; i < 4; i++) speed[i] = (unsigned char)(value >> (8 * i));
    return 0;
}
