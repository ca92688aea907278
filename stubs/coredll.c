/* Stand-in for coredll.dll, the Windows Mobile system library, with only the two functions that
 * NativeMethods.NativeGdi calls. Under Mono the device context that Graphics.GetHdc hands out is
 * libgdiplus's graphics object itself, busy until released: GradientFill releases it, fills each
 * rectangle with a linear gradient brush and takes it again. AlphaBlend cannot reach the source
 * image through libgdiplus, so it draws nothing and answers FALSE. */
typedef struct { int X; int Y; } GpPoint;
typedef struct { int x; int y; unsigned short red, green, blue, alpha; } TRIVERTEX;
typedef struct { unsigned int upperLeft; unsigned int lowerRight; } GRADIENT_RECT;

int GdipReleaseDC(void *graphics, void *hdc);
int GdipGetDC(void *graphics, void **hdc);
int GdipCreateLineBrushI(const GpPoint *point1, const GpPoint *point2, unsigned int color1,
                         unsigned int color2, int wrapMode, void **brush);
int GdipFillRectangleI(void *graphics, void *brush, int x, int y, int width, int height);
int GdipDeleteBrush(void *brush);

#define GRADIENT_FILL_RECT_V 1

static unsigned int argb(const TRIVERTEX *v)
{
    return (unsigned int)(v->alpha >> 8) << 24 | (unsigned int)(v->red >> 8) << 16
        | (unsigned int)(v->green >> 8) << 8 | (unsigned int)(v->blue >> 8);
}

int GradientFill(void *hdc, TRIVERTEX *vertices, unsigned int vertexCount, GRADIENT_RECT *rects,
                 unsigned int rectCount, unsigned int mode)
{
    void *graphics = hdc;
    unsigned int i;
    GdipReleaseDC(graphics, hdc);
    for (i = 0; i < rectCount; i++) {
        TRIVERTEX *a, *b;
        GpPoint from, to;
        void *brush = 0;
        a = &vertices[rects[i].upperLeft];
        b = &vertices[rects[i].lowerRight];
        from.X = a->x;
        from.Y = a->y;
        to.X = mode == GRADIENT_FILL_RECT_V ? a->x : b->x;
        to.Y = mode == GRADIENT_FILL_RECT_V ? b->y : a->y;
        if (GdipCreateLineBrushI(&from, &to, argb(a), argb(b), 0, &brush) == 0) {
            GdipFillRectangleI(graphics, brush, a->x, a->y, b->x - a->x, b->y - a->y);
            GdipDeleteBrush(brush);
        }
    }
    GdipGetDC(graphics, &hdc);
    return 1;
}

int AlphaBlend(void *hdcDest, int xDest, int yDest, int wDest, int hDest, void *hdcSrc, int xSrc,
               int ySrc, int wSrc, int hSrc, unsigned int blend)
{
    return 0;
}
