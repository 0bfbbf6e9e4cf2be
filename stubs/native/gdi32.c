/* Stand-in for the Windows graphics library gdi32.dll (not to be had here; Mono's own map sends
 * "gdi32" to libgdiplus, which lacks this function), holding only what the program's jobs reach:
 *   GetDeviceCaps - the screen's logical resolution (LOGPIXELSX, LOGPIXELSY) as libgdiplus, and
 *                   so Mono's System.Drawing, sees it: the resolution of a libgdiplus drawing
 *                   surface (the X resource Xft.dpi, else 96). Other items are not known here: 0.
 * The device context is not looked at: the only one that the program asks about is the
 * screen's. */
typedef void GpImage;
int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, unsigned char *scan0, GpImage **bitmap);
int GdipGetImageGraphicsContext(GpImage *image, void **graphics);
int GdipGetDpiX(void *graphics, float *dpi);
int GdipGetDpiY(void *graphics, float *dpi);
int GdipDeleteGraphics(void *graphics);
int GdipDisposeImage(GpImage *image);
#define PixelFormat32bppARGB 0x0026200A

#define LOGPIXELSX 88
#define LOGPIXELSY 90

int GetDeviceCaps(void *hdc, int nIndex)
{
    GpImage *bmp = 0;
    void *g = 0;
    float dpi = 96.0f;
    (void)hdc;
    if (nIndex != LOGPIXELSX && nIndex != LOGPIXELSY)
        return 0;
    if (GdipCreateBitmapFromScan0(1, 1, 0, PixelFormat32bppARGB, 0, &bmp) == 0) {
        if (GdipGetImageGraphicsContext(bmp, &g) == 0) {
            if (nIndex == LOGPIXELSX)
                GdipGetDpiX(g, &dpi);
            else
                GdipGetDpiY(g, &dpi);
            GdipDeleteGraphics(g);
        }
        GdipDisposeImage(bmp);
    }
    return (int)(dpi + 0.5f);
}
