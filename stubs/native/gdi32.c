/* Stand-in for the gdi32 functions Scan declares, over libgdiplus (Mono's GDI+): GetHdc()
   hands out the GpGraphics itself and GetHbitmap() a new GpBitmap. SelectObject records the
   bitmap selected into each hdc, BitBlt draws it onto the destination graphics, and
   DeleteObject disposes of the bitmap. */
#include <stddef.h>

int GdipReleaseDC(void *graphics, void *hdc);
int GdipGetDC(void *graphics, void **hdc);
int GdipDrawImageRectRectI(void *graphics, void *image, int dx, int dy, int dw, int dh,
                           int sx, int sy, int sw, int sh, int unit, void *attributes,
                           void *callback, void *data);
int GdipFlush(void *graphics, int intention);
int GdipDisposeImage(void *image);

#define SLOTS 16
static struct {
    void *hdc;
    void *bitmap;
} selected[SLOTS];

void *SelectObject(void *hdc, void *object)
{
    int i, free_slot = -1;
    void *old;
    for (i = 0; i < SLOTS; i++) {
        if (selected[i].hdc == hdc)
            break;
        if (!selected[i].hdc && free_slot < 0)
            free_slot = i;
    }
    if (i == SLOTS) {
        if (free_slot < 0)
            return NULL;
        i = free_slot;
        selected[i].hdc = hdc;
    }
    old = selected[i].bitmap;
    selected[i].bitmap = object;
    return old;
}

int DeleteObject(void *object)
{
    return object && GdipDisposeImage(object) == 0;
}

int BitBlt(void *dest, int x, int y, int w, int h, void *src, int xs, int ys, int rop)
{
    void *bitmap = NULL, *hdc;
    int i, status;
    for (i = 0; i < SLOTS; i++)
        if (selected[i].hdc == src)
            bitmap = selected[i].bitmap;
    if (!bitmap)
        return 0;
    /* The destination is locked while its hdc is out; release it to draw, then take it back. */
    GdipReleaseDC(dest, dest);
    status = GdipDrawImageRectRectI(dest, bitmap, x, y, w, h, xs, ys, w, h, 2 /* UnitPixel */, NULL, NULL, NULL);
    GdipFlush(dest, 0);
    GdipGetDC(dest, &hdc);
    return status == 0;
}
