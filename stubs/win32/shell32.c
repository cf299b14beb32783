/* Stands in for the Windows shell's shell32.dll, which this machine doesn't have: SHAppBarMessage
 * as DKBottomline's Form1 declares it. There is no taskbar and no other appbar, so every message
 * succeeds and a proposed rectangle stays as it is; each call writes one line to standard error,
 * so a run shows what the bar asked of the shell. */
#include <stdio.h>

typedef struct {
    int left, top, right, bottom;
} RECT;

typedef struct {
    int cbSize;
    void *hWnd;
    int uCallbackMessage;
    int uEdge;
    RECT rc;
    void *lParam;
} APPBARDATA;

static const char *message_names[] = { "ABM_NEW", "ABM_REMOVE", "ABM_QUERYPOS", "ABM_SETPOS" };

int SHAppBarMessage(int message, APPBARDATA *abd)
{
    if (message >= 0 && message < 4)
        fprintf(stderr, "shell32: SHAppBarMessage %s", message_names[message]);
    else
        fprintf(stderr, "shell32: SHAppBarMessage %d", message);
    fprintf(stderr, " edge=%d rc=%d,%d,%d,%d\n", abd->uEdge, abd->rc.left, abd->rc.top, abd->rc.right, abd->rc.bottom);
    return 1;
}
