/* Stand-in for CamApi.dll, the document camera's SDK (a device that is not here): a virtual
   camera. CAMAPI_COUNT sets the number of cameras (default 2); CAMAPI_IMAGE / CAMAPI_IMAGE2 name
   a 24- or 32-bit BMP that camera 0 / camera 1 sees, scaled to the frame size and read again when the
   file changes. Without one, the camera sees a grey desk with a white page turned a few degrees
   that carries dark lines. Brightness (property 0) and exposure (control 4) change the frames.
   CAMAPI_PID replaces the product id "0c456366"; the settings dialog and focus requests are
   printed, and appended to the file CAMAPI_LOG names when that is set. */
#include <math.h>
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>

typedef void (*frame_callback)(unsigned char *frame, int w, int h);

enum { BRIGHT_MIN = -64, BRIGHT_MAX = 64, BRIGHT_DEFAULT = 0, EXPO_MIN = -13, EXPO_MAX = -1, EXPO_DEFAULT = -6 };
static int brightness = BRIGHT_DEFAULT, exposure = EXPO_DEFAULT, auto_exposure = 0;
static int focus_requests[2];

typedef struct {
    pthread_t thread;
    volatile int running;
    int id, w, h;
    frame_callback callback;
} preview;
static preview previews[2];

static const int formats0[] = { 1, 1600, 1200, 1, 1280, 960, 1, 800, 600, 1, 640, 480 };
static const int formats1[] = { 1, 640, 480, 1, 320, 240 };

int CAMAPI_CameraCount(void)
{
    const char *count = getenv("CAMAPI_COUNT");
    return count ? atoi(count) : 2;
}

int CAM_GetDevCount(void)
{
    return CAMAPI_CameraCount();
}

int CAMAPI_CameraName(int id, char *name, int size)
{
    memset(name, 0, size);
    snprintf(name, size, "Virtual Camera %d", id);
    return 0;
}

static void report(const char *format, int a, int b)
{
    const char *log = getenv("CAMAPI_LOG");
    FILE *f;
    printf(format, a, b);
    fflush(stdout);
    if (log && (f = fopen(log, "a")) != NULL) {
        fprintf(f, format, a, b);
        fclose(f);
    }
}

int CAM_GetDevPID(int id, char *pid)
{
    const char *product = getenv("CAMAPI_PID");
    memcpy(pid, product && strlen(product) == 8 ? product : "0c456366", 8);
    return 0;
}

int CAM_EnumFormat(int id, int *formats, unsigned char *path)
{
    const int *list = id == 0 ? formats0 : formats1;
    int n = id == 0 ? 4 : 2;
    if (id < 0 || id >= CAMAPI_CameraCount())
        return 0;
    memcpy(formats, list, n * 3 * sizeof(int));
    return n;
}

/* The 24- or 32-bit BMP a camera sees, scaled to w x h, rows top-down (BGR). */
static int load_bmp(const char *file, unsigned char *frame, int w, int h)
{
    FILE *f = fopen(file, "rb");
    unsigned char head[54], *pixels;
    int bw, bh, top_down, stride, x, y, bytes;
    if (!f)
        return 0;
    if (fread(head, 1, 54, f) != 54 || head[0] != 'B' || head[1] != 'M' || (head[28] != 24 && head[28] != 32)) {
        fclose(f);
        return 0;
    }
    bw = *(int *)(head + 18);
    bh = *(int *)(head + 22);
    top_down = bh < 0;
    bh = abs(bh);
    bytes = head[28] / 8;
    stride = (bw * bytes + 3) & ~3;
    pixels = malloc((size_t)stride * bh);
    fseek(f, *(int *)(head + 10), SEEK_SET);
    if (fread(pixels, 1, (size_t)stride * bh, f) != (size_t)stride * bh) {
        free(pixels);
        fclose(f);
        return 0;
    }
    fclose(f);
    for (y = 0; y < h; y++) {
        int sy = y * bh / h;
        unsigned char *row = pixels + (size_t)stride * (top_down ? sy : bh - 1 - sy);
        for (x = 0; x < w; x++)
            memcpy(frame + ((size_t)y * w + x) * 3, row + (x * bw / w) * bytes, 3);
    }
    free(pixels);
    return 1;
}

/* A grey desk with a white page turned about 4 degrees, carrying dark lines of "text". */
static void desk_view(unsigned char *frame, int w, int h)
{
    double a = 4.0 * M_PI / 180, c = cos(a), s = sin(a);
    double pw = w * 0.55, ph = h * 0.75, cx = w / 2.0, cy = h / 2.0;
    int x, y;
    for (y = 0; y < h; y++)
        for (x = 0; x < w; x++) {
            double u = (x - cx) * c + (y - cy) * s, v = -(x - cx) * s + (y - cy) * c;
            unsigned char *p = frame + ((size_t)y * w + x) * 3, value = 110;
            if (fabs(u) < pw / 2 && fabs(v) < ph / 2) {
                double line = (v + ph / 2) / (ph / 20);
                int in_text = fabs(u) < pw / 2 - pw * 0.1 && line > 2 && line < 18 && line - floor(line) < 0.35;
                value = in_text ? 40 : 235;
            }
            p[0] = p[1] = p[2] = value;
        }
}

static void *run_preview(void *arg)
{
    preview *pv = arg;
    size_t size = (size_t)pv->w * pv->h * 3;
    unsigned char *view = malloc(size), *frame = malloc(size);
    const char *file = getenv(pv->id == 0 ? "CAMAPI_IMAGE" : "CAMAPI_IMAGE2");
    struct timespec loaded = { 0, 0 };
    struct stat st;
    if (!file || !load_bmp(file, view, pv->w, pv->h))
        desk_view(view, pv->w, pv->h);
    while (pv->running) {
        int offset = brightness + (exposure - EXPO_DEFAULT) * 10;
        size_t i;
        if (file && stat(file, &st) == 0 && (st.st_mtim.tv_sec != loaded.tv_sec || st.st_mtim.tv_nsec != loaded.tv_nsec) &&
            load_bmp(file, view, pv->w, pv->h))
            loaded = st.st_mtim;
        for (i = 0; i < size; i++) {
            int v = view[i] + offset;
            frame[i] = v < 0 ? 0 : v > 255 ? 255 : v;
        }
        pv->callback(frame, pv->w, pv->h);
        usleep(100000);
    }
    free(view);
    free(frame);
    return NULL;
}

static int start_preview(int slot, int id, int w, int h, frame_callback callback)
{
    preview *pv = &previews[slot];
    if (id < 0 || id >= CAMAPI_CameraCount() || pv->running)
        return -1;
    pv->id = id;
    pv->w = w;
    pv->h = h;
    pv->callback = callback;
    pv->running = 1;
    pthread_create(&pv->thread, NULL, run_preview, pv);
    report("CamApi: camera %d opened at width %d\n", id, w);
    return 0;
}

static int stop_preview(int slot)
{
    preview *pv = &previews[slot];
    if (!pv->running)
        return -1;
    pv->running = 0;
    pthread_join(pv->thread, NULL);
    report("CamApi: camera %d closed (slot %d)\n", pv->id, slot);
    return 0;
}

int previewDeviceA(int id, int mode, int w, int h, frame_callback callback) { return start_preview(0, id, w, h, callback); }
int previewDeviceB(int id, int mode, int w, int h, frame_callback callback) { return start_preview(1, id, w, h, callback); }
int CloseDeviceA(void) { return stop_preview(0); }
int CloseDeviceB(void) { return stop_preview(1); }

static void range(int min, int max, int def, int cur, int flags, int *pmin, int *pmax, int *pstep, int *pdef, int *pflags, int *pcur)
{
    *pmin = min;
    *pmax = max;
    *pstep = 1;
    *pdef = def;
    *pflags = flags;
    *pcur = cur;
}

int CAM_ProGetA(int prop, int *min, int *max, int *step, int *def, int *flags, int *cur)
{
    if (prop != 0)
        return -1;
    range(BRIGHT_MIN, BRIGHT_MAX, BRIGHT_DEFAULT, brightness, 0, min, max, step, def, flags, cur);
    return 0;
}

int CAM_ProSetA(int prop, int value, int flags)
{
    if (prop != 0 || value < BRIGHT_MIN || value > BRIGHT_MAX)
        return -1;
    brightness = value;
    return 0;
}

int CAM_CtlGetA(int ctl, int *min, int *max, int *step, int *def, int *flags, int *cur)
{
    if (ctl != 4)
        return -1;
    range(EXPO_MIN, EXPO_MAX, EXPO_DEFAULT, exposure, auto_exposure, min, max, step, def, flags, cur);
    return 0;
}

int CAM_CtlSetA(int ctl, int value, int flags)
{
    if (ctl != 4 || value < EXPO_MIN || value > EXPO_MAX)
        return -1;
    exposure = value;
    auto_exposure = flags;
    return 0;
}

static int show_dialog(int slot)
{
    report("CamApi: settings of camera %d: brightness %d", previews[slot].id, brightness);
    report(", exposure %d, auto %d\n", exposure, auto_exposure);
    return 0;
}

int CAM_showDLGA(void) { return show_dialog(0); }
int CAM_showDLGB(void) { return show_dialog(1); }

static int focus(int slot)
{
    focus_requests[slot]++;
    report("CamApi: focus request %d for camera %d\n", focus_requests[slot], previews[slot].id);
    return 0;
}

int ManualFocus(void) { return focus(0); }
int ManualFocusB(void) { return focus(0); }

int initdll(void)
{
    return 0;
}
