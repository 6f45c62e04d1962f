/* Stand-in for Windows' user32.dll, which Mono lacks: the one call the program makes of it,
   ShowWindow (minimize), as libuser32.so. There is no window manager to ask here: it answers that
   the window was visible before. */
int ShowWindow(void *hWnd, int nCmdShow)
{
    (void)hWnd;
    (void)nCmdShow;
    return 1;
}
