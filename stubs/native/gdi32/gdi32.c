/* Stand-in for the Windows gdi32 call the add-in makes (Connect.PointsPerPixel): the screen's
 * device context reports 96 pixels per logical inch. */
int GetDeviceCaps(int hDC, int nIndex)
{
    (void)hDC;
    if (nIndex == 88 || nIndex == 90) return 96;   /* LOGPIXELSX, LOGPIXELSY */
    return 0;
}
