/*
 * Stand-in for shell32.dll's SHAppBarMessage, which does not exist here (see README). It keeps the
 * taskbar state for this process: ABM_GETSTATE (4) returns the state last set and ABM_SETSTATE (10)
 * takes it from the structure's lParam and returns TRUE. The structure has Windows' layout: the
 * window handle and lParam are pointer-sized; the window handle is not needed.
 */
#include <stdint.h>

typedef struct {
    int32_t cbSize;
    intptr_t hWnd;
    int32_t uCallbackMessage, uEdge;
    int32_t left, top, right, bottom;
    intptr_t lParam;
} APPBARDATA;

static intptr_t state;

int32_t SHAppBarMessage(int32_t msg, APPBARDATA *data)
{
    if (msg == 10) {
        state = data->lParam;
        return 1;
    }
    return msg == 4 ? (int32_t)state : 0;
}
