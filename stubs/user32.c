/*
 * Stand-in for user32.dll, which does not exist here (see README).
 * Calls that would lock, shut down or move things on a real desktop only record themselves,
 * with their arguments, on standard error and return as Windows would on success.
 */
#include <stdio.h>
#include <stdint.h>

void ReleaseCapture(void)
{
    fprintf(stderr, "user32: ReleaseCapture()\n");
}

int32_t SendMessageA(int32_t hwnd, int32_t msg, int32_t wparam, void *lparam)
{
    fprintf(stderr, "user32: SendMessageA(%d, %d, %d)\n", hwnd, msg, wparam);
    return 0;
}

int32_t LockWorkStation(void)
{
    fprintf(stderr, "user32: LockWorkStation()\n");
    return 1;
}

int32_t ExitWindowsEx(int32_t flags, int32_t reserved)
{
    fprintf(stderr, "user32: ExitWindowsEx(%d, %d)\n", flags, reserved);
    return 1;
}

void keybd_event(uint8_t vk, uint8_t scan, int16_t flags, int16_t extra)
{
    fprintf(stderr, "user32: keybd_event(%d, %d, %d, %d)\n", vk, scan, flags, extra);
}
