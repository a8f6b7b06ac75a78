/* Stand-in for the Windows user32 calls the add-in makes (Connect.ScreenWidth/ScreenHeight and
 * PointsPerPixel): a single 1024 x 768 screen whose device context is 1. */
int GetSystemMetrics(int nIndex)
{
    if (nIndex == 0) return 1024;   /* SM_CXSCREEN */
    if (nIndex == 1) return 768;    /* SM_CYSCREEN */
    return 0;
}

int GetDC(int hwnd)
{
    (void)hwnd;
    return 1;
}

int ReleaseDC(int hwnd, int hDC)
{
    (void)hwnd;
    return hDC == 1 ? 1 : 0;
}
