/*
 * Stand-in for the one function the window program takes from Windows' Gdi32.dll, which Mono
 * does not have: CreateRoundRectRgn. It builds the rounded-rectangle region through libgdiplus
 * (the library behind Mono's System.Drawing) and returns the libgdiplus region, which Mono's
 * Region.FromHrgn takes. Built as libGdi32.so beside FlatFileChecker.exe, where Mono finds
 * "Gdi32.dll".
 */
typedef int GpStatus;
typedef struct GpPath GpPath;
typedef struct GpRegion GpRegion;

GpStatus GdipCreatePath(int fillMode, GpPath **path);
GpStatus GdipAddPathArcI(GpPath *path, int x, int y, int width, int height, float startAngle, float sweepAngle);
GpStatus GdipClosePathFigure(GpPath *path);
GpStatus GdipCreateRegionPath(GpPath *path, GpRegion **region);
GpStatus GdipDeletePath(GpPath *path);

/* Region of the rectangle (left, top)-(right, bottom) with corners of the given ellipse size. */
void *CreateRoundRectRgn(int left, int top, int right, int bottom, int widthEllipse, int heightEllipse)
{
    GpPath *path = 0;
    GpRegion *region = 0;
    if (GdipCreatePath(0, &path) != 0)
        return 0;
    GdipAddPathArcI(path, left, top, widthEllipse, heightEllipse, 180, 90);
    GdipAddPathArcI(path, right - widthEllipse, top, widthEllipse, heightEllipse, 270, 90);
    GdipAddPathArcI(path, right - widthEllipse, bottom - heightEllipse, widthEllipse, heightEllipse, 0, 90);
    GdipAddPathArcI(path, left, bottom - heightEllipse, widthEllipse, heightEllipse, 90, 90);
    GdipClosePathFigure(path);
    if (GdipCreateRegionPath(path, &region) != 0)
        region = 0;
    GdipDeletePath(path);
    return region;
}
