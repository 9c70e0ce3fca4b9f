/*
 * Plain stand-in for a printer's device caps (gdi32's GetDeviceCaps), which Mono on Linux does
 * not have. It answers as one fixed printer, whatever the device context: A4 paper at 600 dpi
 * with 5 mm unprintable at each edge. DmsComponent.dll.config maps gdi32.dll to this library.
 */
#define DOTS_PER_INCH 600
#define MM_TO_DOTS(mm) ((int)((mm) * DOTS_PER_INCH / 25.4 + 0.5))

enum { HORZSIZE = 4, VERTSIZE = 6, HORZRES = 8, VERTRES = 10,
       PHYSICALWIDTH = 110, PHYSICALHEIGHT = 111, PHYSICALOFFSETX = 112, PHYSICALOFFSETY = 113 };

int GetDeviceCaps(void *hdc, int index)
{
    (void)hdc;
    switch (index) {
    case HORZSIZE: return 200;
    case VERTSIZE: return 287;
    case HORZRES: return MM_TO_DOTS(200);
    case VERTRES: return MM_TO_DOTS(287);
    case PHYSICALWIDTH: return MM_TO_DOTS(210);
    case PHYSICALHEIGHT: return MM_TO_DOTS(297);
    case PHYSICALOFFSETX: return MM_TO_DOTS(5);
    case PHYSICALOFFSETY: return MM_TO_DOTS(5);
    default: return 0;
    }
}
