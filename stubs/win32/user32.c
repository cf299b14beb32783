/* Stands in for the Windows shell's user32.dll, which this machine doesn't have: the functions
 * that DKBottomline's Form1 declares, with its signatures. Nothing is moved or sent; each call
 * succeeds and writes one line to standard error, so a run shows what the bar asked of the shell. */
#include <stdio.h>

/* The same string always gives the same id, in the range of registered messages. */
int RegisterWindowMessageA(const char *name)
{
    unsigned int hash = 5381;
    const char *p;
    int id;

    for (p = name; *p; p++)
        hash = hash * 33 + (unsigned char)*p;
    id = 0xC000 + (int)(hash % 0x4000);
    fprintf(stderr, "user32: RegisterWindowMessageA \"%s\" = 0x%X\n", name, id);
    return id;
}

int MoveWindow(int hwnd, int x, int y, int width, int height, int repaint)
{
    fprintf(stderr, "user32: MoveWindow x=%d y=%d width=%d height=%d\n", x, y, width, height);
    return 1;
}

int SendMessageA(int hwnd, int msg, int wparam, double *lparam)
{
    fprintf(stderr, "user32: SendMessageA msg=%d wParam=%d\n", msg, wparam);
    return 0;
}

int ReleaseCapture(void)
{
    fprintf(stderr, "user32: ReleaseCapture\n");
    return 1;
}
