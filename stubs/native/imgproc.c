/* Stand-in for ImgProc.dll, the camera maker's image library: frame buffers, turning and
   scaling, grey and black-and-white conversion, background removal, page finding, paper and
   change detection, QR and barcode reading (zbar), page direction (Tesseract's orientation
   detection) and JPEG pages into a PDF (libharu). Frames are 3 bytes a pixel, B G R, rows
   top-down with no padding. */
#include <hpdf.h>
#include <iconv.h>
#include <leptonica/allheaders.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <tesseract/capi.h>
#include <zbar.h>

#define LUM(p) (((p)[2] * 299 + (p)[1] * 587 + (p)[0] * 114) / 1000)

/* ---- buffers, turning, scaling ---- */

unsigned char *getbuf(int size) { return calloc((size_t)size + 16, 1); }
unsigned char *getbuf2(int size) { return calloc((size_t)size + 16, 1); }
unsigned char *getptr(unsigned char *buf) { return buf; }

int getbufcopy(unsigned char *buf, const unsigned char *frame, int w, int h)
{
    memcpy(buf, frame, (size_t)w * h * 3);
    return 0;
}

/* Copies src (w x h) into dst turned clockwise by quarter turns; a quarter-turned frame is h wide. */
static int turn(const unsigned char *src, int w, int h, unsigned char *dst, int quarters)
{
    int x, y;
    for (y = 0; y < h; y++)
        for (x = 0; x < w; x++) {
            size_t d;
            switch (quarters) {
            case 1: d = (size_t)x * h + (h - 1 - y); break;
            case 2: d = (size_t)(h - 1 - y) * w + (w - 1 - x); break;
            case 3: d = (size_t)(w - 1 - x) * h + y; break;
            default: d = (size_t)y * w + x;
            }
            memcpy(dst + d * 3, src + ((size_t)y * w + x) * 3, 3);
        }
    return 0;
}

int rora0(const unsigned char *src, int w, int h, unsigned char *dst) { return turn(src, w, h, dst, 0); }
int rora90(const unsigned char *src, int w, int h, unsigned char *dst) { return turn(src, w, h, dst, 1); }
int rora180(const unsigned char *src, int w, int h, unsigned char *dst) { return turn(src, w, h, dst, 2); }
int rora270(const unsigned char *src, int w, int h, unsigned char *dst) { return turn(src, w, h, dst, 3); }

int ImageInsert(const unsigned char *src, unsigned char *dst, int w, int h, int out_w, int out_h)
{
    int x, y;
    for (y = 0; y < out_h; y++)
        for (x = 0; x < out_w; x++)
            memcpy(dst + ((size_t)y * out_w + x) * 3, src + ((size_t)(y * h / out_h) * w + x * w / out_w) * 3, 3);
    return 0;
}

/* ---- grey, black and white ---- */

int toGray8Bit(unsigned char *buf, int w, int h)
{
    size_t i, n = (size_t)w * h;
    for (i = 0; i < n; i++)
        buf[i] = LUM(buf + i * 3);
    return 0;
}

static int otsu_histogram(const long *hist)
{
    long total = 0, sum = 0, weight = 0, sum_b = 0;
    double best = -1;
    int t, threshold = 0;
    for (t = 0; t < 256; t++) {
        total += hist[t];
        sum += t * hist[t];
    }
    for (t = 0; t < 256; t++) {
        double mb, mf, between;
        weight += hist[t];
        if (weight == 0 || weight == total)
            continue;
        sum_b += t * hist[t];
        mb = (double)sum_b / weight;
        mf = (double)(sum - sum_b) / (total - weight);
        between = (double)weight * (total - weight) * (mb - mf) * (mb - mf);
        if (between > best) {
            best = between;
            threshold = t;
        }
    }
    return threshold;
}

int otsu(const unsigned char *buf, int w, int h, int x0, int y0, int x1, int y1)
{
    long hist[256] = { 0 };
    int x, y;
    for (y = y0; y < y1 && y < h; y++)
        for (x = x0; x < x1 && x < w; x++)
            hist[buf[(size_t)y * w + x]]++;
    return otsu_histogram(hist);
}

int toBlackWhite8Bit(unsigned char *buf, int w, int h, int threshold)
{
    size_t i, n = (size_t)w * h;
    for (i = 0; i < n; i++)
        buf[i] = buf[i] > threshold ? 255 : 0;
    return 0;
}

/* ---- background removal: the paper's level becomes white, darker marks keep their contrast ---- */

static void remove_background(unsigned char *buf, size_t pixels, int step)
{
    long hist[256] = { 0 }, count = 0;
    size_t i;
    int paper = 255;
    for (i = 0; i < pixels; i++)
        hist[LUM(buf + i * step)]++;
    for (paper = 255; paper > 0 && count < (long)(pixels / 10); paper--)
        count += hist[paper];
    if (paper < 64)
        return;
    for (i = 0; i < pixels; i++) {
        unsigned char *p = buf + i * step;
        int c;
        for (c = 0; c < 3; c++) {
            int v = p[c] * 255 / (paper * 85 / 100);
            p[c] = v > 255 ? 255 : v;
        }
    }
}

int DelBackColor2(unsigned char *buf, int w, int h)
{
    remove_background(buf, (size_t)w * h, 3);
    return 0;
}

/* n bytes of in from one code page to another into out (NUL-terminated); where iconv cannot,
   in is copied as it is. */
static void recode(const char *to, const char *from, const char *in, size_t n, char *out, size_t size)
{
    char *i = (char *)in, *o = out;
    size_t out_left = size - 1;
    iconv_t cd = iconv_open(to, from);
    if (cd == (iconv_t)-1 || iconv(cd, &i, &n, &o, &out_left) == (size_t)-1)
        snprintf(out, size, "%s", in);
    else
        *o = 0;
    if (cd != (iconv_t)-1)
        iconv_close(cd);
}

/* A path handed over as GB2312 bytes with no terminator: up to the first NUL or the end of the
   first image or PDF extension, converted to UTF-8 with "\" read as "/". */
static void path_from_bytes(const char *bytes, char *out, size_t size)
{
    static const char *ext[] = { ".pdf", ".jpg", ".bmp", ".png", ".tif", ".gif" };
    char raw[4096], *o;
    size_t n = 0;
    while (n < sizeof raw - 1 && bytes[n]) {
        int e, hit = 0;
        raw[n] = bytes[n];
        n++;
        for (e = 0; e < 6 && n >= 4; e++)
            hit |= strncasecmp(raw + n - 4, ext[e], 4) == 0;
        if (hit)
            break;
    }
    raw[n] = 0;
    recode("UTF-8", "GB2312", raw, n, out, size);
    for (o = out; *o; o++)
        if (*o == '\\')
            *o = '/';
}

int DelBackColor(const char *path_bytes)
{
    char path[4096];
    PIX *pix, *rgb;
    int format;
    path_from_bytes(path_bytes, path, sizeof path);
    if (!(pix = pixRead(path)))
        return -1;
    format = pixGetInputFormat(pix);
    rgb = pixConvertTo32(pix);
    remove_background((unsigned char *)pixGetData(rgb), (size_t)pixGetWidth(rgb) * pixGetHeight(rgb), 4);
    pixCopyResolution(rgb, pix);
    pixWrite(path, rgb, format == IFF_UNKNOWN ? IFF_PNG : format);
    pixDestroy(&pix);
    pixDestroy(&rgb);
    return 0;
}

/* ---- pages on the desk ---- */

/* Finds up to five light regions (pages) on the darker desk in a grid of step-pixel cells.
   ret gets five blocks of four corners (top-left, top-right, bottom-right, bottom-left), largest
   page first, x stored as (w - x) / step and y as y / step; unused blocks are 0. min_cells is the
   smallest page, in cells, that counts. */
int jiupian5_sub(const unsigned char *frame, unsigned char *tmp, int *ret, int w, int h, int step,
                 int p1, int min_cells, int p3, int p4)
{
    int gw, gh, x, y, i, pages = 0, threshold;
    long hist[256] = { 0 };
    int *label, *stack, sizes[5] = { 0 }, corner[5][8];
    if (step < 1)
        step = 1;
    gw = w / step;
    gh = h / step;
    memset(ret, 0, 40 * sizeof(int));
    for (y = 0; y < gh; y++)
        for (x = 0; x < gw; x++) {
            tmp[y * gw + x] = LUM(frame + ((size_t)y * step * w + x * step) * 3);
            hist[tmp[y * gw + x]]++;
        }
    threshold = otsu_histogram(hist);
    label = calloc((size_t)gw * gh, sizeof(int));
    stack = malloc((size_t)gw * gh * sizeof(int));
    for (i = 0; i < gw * gh; i++) {
        int top = 0, n = 0, k, c[8] = { 0 }, best[4];
        if (label[i] || tmp[i] <= threshold)
            continue;
        label[i] = 1;
        stack[top++] = i;
        /* corners: the cells with the smallest x+y, largest x-y, largest x+y, smallest x-y */
        best[0] = best[2] = best[1] = best[3] = 0;
        while (top) {
            int cell = stack[--top], cx = cell % gw, cy = cell / gw, d;
            int score[4] = { -(cx + cy), cx - cy, cx + cy, -(cx - cy) };
            for (k = 0; k < 4; k++)
                if (n == 0 || score[k] > best[k]) {
                    best[k] = score[k];
                    c[k * 2] = cx;
                    c[k * 2 + 1] = cy;
                }
            n++;
            for (d = 0; d < 4; d++) {
                int nx = cx + (d == 0) - (d == 1), ny = cy + (d == 2) - (d == 3), nc = ny * gw + nx;
                if (nx >= 0 && nx < gw && ny >= 0 && ny < gh && !label[nc] && tmp[nc] > threshold) {
                    label[nc] = 1;
                    stack[top++] = nc;
                }
            }
        }
        if (n < min_cells)
            continue;
        /* keep the five largest, largest first */
        for (k = 0; k < 5 && sizes[k] >= n; k++)
            ;
        if (k == 5)
            continue;
        memmove(&sizes[k + 1], &sizes[k], (4 - k) * sizeof(int));
        memmove(corner[k + 1], corner[k], (4 - k) * sizeof corner[0]);
        sizes[k] = n;
        memcpy(corner[k], c, sizeof c);
        if (pages < 5)
            pages++;
    }
    for (i = 0; i < pages; i++)
        for (x = 0; x < 4; x++) {
            ret[i * 8 + x * 2] = gw - corner[i][x * 2];
            ret[i * 8 + x * 2 + 1] = corner[i][x * 2 + 1];
        }
    free(label);
    free(stack);
    return pages > 0 ? 0 : 1;
}

/* 0 when a page (a bright region) lies in the grey view, 1 when not. */
int CheckPaper(const unsigned char *grey, int w, int h)
{
    long hist[256] = { 0 }, bright = 0;
    size_t i, n = (size_t)w * h;
    int t;
    for (i = 0; i < n; i++)
        hist[grey[i]]++;
    t = otsu_histogram(hist);
    for (i = t + 1; i < 256; i++)
        bright += hist[i];
    return t > 0 && bright * 10 > (long)n ? 0 : 1;
}

/* The share of sampled values that moved by more than the sensitivity allows, compared with the
   allowed share in percent: negative when the view changed, else how much room was left. The
   current view becomes the reference for the next call. */
static int compare(const unsigned char *cur, unsigned char *ref, size_t n, int xc_value, int range_value)
{
    size_t i, changed = 0, sampled = 0;
    int tolerance = 100 - range_value, percent;
    for (i = 0; i < n; i += 7, sampled++)
        if (abs(cur[i] - ref[i]) > tolerance)
            changed++;
    memcpy(ref, cur, n);
    percent = sampled ? (int)(changed * 100 / sampled) : 0;
    return percent > xc_value ? -1 : xc_value - percent;
}

int CompareBuf(const unsigned char *cur, unsigned char *ref, int w, int h, int xc_value, int range_value)
{
    return compare(cur, ref, (size_t)w * h * 3, xc_value, range_value);
}

int CompareBuf2(const unsigned char *cur, unsigned char *ref, int w, int h, int xc_value, int range_value)
{
    return compare(cur, ref, (size_t)w * h, xc_value, range_value);
}

int get_average(const unsigned char *buf, int w, int h)
{
    size_t i, n = (size_t)w * h;
    unsigned long long sum = 0;
    for (i = 0; i < n; i++)
        sum += LUM(buf + i * 3);
    return n ? (int)(sum / n) : 0;
}

/* rec gets the left, right, top and bottom of the pixels differing from average by more than
   difference; returns how many there are. */
int biankuang(const unsigned char *buf, int w, int h, int average, int difference, int *rec)
{
    int x, y, count = 0;
    rec[0] = w;
    rec[1] = 0;
    rec[2] = h;
    rec[3] = 0;
    for (y = 0; y < h; y++)
        for (x = 0; x < w; x++)
            if (abs(LUM(buf + ((size_t)y * w + x) * 3) - average) > difference) {
                count++;
                if (x < rec[0]) rec[0] = x;
                if (x > rec[1]) rec[1] = x;
                if (y < rec[2]) rec[2] = y;
                if (y > rec[3]) rec[3] = y;
            }
    return count;
}

/* ---- codes ---- */

/* Decodes the first symbol zbar finds in the frame; writes nothing when there is none. zbar's
   UTF-8 is handed back as GB18030, the code page the program reads results in. */
static int read_code(const unsigned char *frame, int w, int h, char *result, int size, int with_type)
{
    char text[2048];
    zbar_image_scanner_t *scanner = zbar_image_scanner_create();
    zbar_image_t *image = zbar_image_create();
    unsigned char *grey = malloc((size_t)w * h);
    const zbar_symbol_t *symbol;
    size_t i;
    int found = 0;
    for (i = 0; i < (size_t)w * h; i++)
        grey[i] = LUM(frame + i * 3);
    zbar_image_scanner_set_config(scanner, 0, ZBAR_CFG_ENABLE, 1);
    zbar_image_set_format(image, zbar_fourcc('Y', '8', '0', '0'));
    zbar_image_set_size(image, w, h);
    zbar_image_set_data(image, grey, (unsigned long)w * h, zbar_image_free_data);
    if (zbar_scan_image(scanner, image) > 0 && (symbol = zbar_image_first_symbol(image)) != NULL) {
        if (with_type)
            snprintf(text, size, "%s:%s", zbar_symbol_get_data(symbol), zbar_get_symbol_name(zbar_symbol_get_type(symbol)));
        else
            snprintf(text, size, "%s", zbar_symbol_get_data(symbol));
        recode("GB18030", "UTF-8", text, strlen(text), result, size);
        found = 1;
    }
    zbar_image_destroy(image);
    zbar_image_scanner_destroy(scanner);
    return found;
}

int QrCodeRead(const unsigned char *image, int w, int h, char *result)
{
    return read_code(image, w, h, result, 2048, 0);
}

int skRecogBarcodeImage(const unsigned char *frame, int w, int h, char *result)
{
    return read_code(frame, w, h, result, 1024, 1);
}

/* The page's clockwise turn from Tesseract's orientation detection: 0, 90, 180, 270 degrees
   give 0, 1, 2, 3; a page it cannot judge gives 0. */
int GetDirectionFromBMP(const unsigned char *bmp)
{
    TessBaseAPI *api;
    PIX *pix;
    int degrees = 0, result = 0;
    float confidence = 0, script_confidence = 0;
    const char *script = NULL;
    unsigned int size = bmp[2] | bmp[3] << 8 | bmp[4] << 16 | (unsigned int)bmp[5] << 24;
    if (bmp[0] != 'B' || bmp[1] != 'M' || !(pix = pixReadMem(bmp, size)))
        return 0;
    if (pixGetXRes(pix) == 0)
        pixSetResolution(pix, 300, 300);
    api = TessBaseAPICreate();
    if (TessBaseAPIInit3(api, NULL, "osd") == 0) {
        TessBaseAPISetImage2(api, pix);
        if (TessBaseAPIDetectOrientationScript(api, &degrees, &confidence, &script, &script_confidence))
            result = (degrees / 90) % 4;
    }
    TessBaseAPIEnd(api);
    TessBaseAPIDelete(api);
    pixDestroy(&pix);
    return result;
}

/* ---- PDF of JPEG pages ---- */

static HPDF_Doc pdf;
static char pdf_path[4096];

static void pdf_error(HPDF_STATUS error, HPDF_STATUS detail, void *data)
{
    fprintf(stderr, "ImgProc: PDF error %04X (%u)\n", (unsigned)error, (unsigned)detail);
}

int pdf_start(const char *path_bytes)
{
    path_from_bytes(path_bytes, pdf_path, sizeof pdf_path);
    if (pdf)
        HPDF_Free(pdf);
    pdf = HPDF_New(pdf_error, NULL);
    return pdf ? 0 : -1;
}

/* The JPEG's density from its JFIF header, in dots per inch; 0 when it has none. */
static double jpeg_dpi(const char *path)
{
    unsigned char head[20];
    FILE *f = fopen(path, "rb");
    size_t n = f ? fread(head, 1, sizeof head, f) : 0;
    if (f)
        fclose(f);
    if (n < 18 || head[0] != 0xFF || head[1] != 0xD8 || head[2] != 0xFF || head[3] != 0xE0 || memcmp(head + 6, "JFIF", 5) != 0)
        return 0;
    if (head[13] == 1)
        return head[14] << 8 | head[15];
    if (head[13] == 2)
        return (head[14] << 8 | head[15]) * 2.54;
    return 0;
}

int pdf_addPage(const char *path_bytes)
{
    char path[4096];
    HPDF_Image image;
    HPDF_Page page;
    double dpi, w, h;
    if (!pdf)
        return -1;
    path_from_bytes(path_bytes, path, sizeof path);
    if (!(image = HPDF_LoadJpegImageFromFile(pdf, path)))
        return -1;
    dpi = jpeg_dpi(path);
    if (dpi <= 0)
        dpi = 72;
    w = HPDF_Image_GetWidth(image) * 72 / dpi;
    h = HPDF_Image_GetHeight(image) * 72 / dpi;
    page = HPDF_AddPage(pdf);
    HPDF_Page_SetWidth(page, w);
    HPDF_Page_SetHeight(page, h);
    HPDF_Page_DrawImage(page, image, 0, 0, w, h);
    return 0;
}

int pdf_end(void)
{
    int status;
    if (!pdf)
        return -1;
    status = HPDF_SaveToFile(pdf, pdf_path) == HPDF_OK ? 0 : -1;
    HPDF_Free(pdf);
    pdf = NULL;
    return status;
}
