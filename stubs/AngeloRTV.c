/* Stand-in for the capture card's driver library AngeloRTV.dll, which this machine lacks along with
 * the card. Each port draws a test picture of its own (eight colour bars whose order turns with the
 * channel, and a band that moves down each frame) on a thread of its own, at the video format's
 * frame rate, and calls back as the card's interrupt would. Built as libAngeloRTV.so, which Mono's
 * DllImport of "AngeloRTV.dll" finds. ANGELORTV_PORTS (default 4) is how many ports the card has.
 * Images are saved through libgdiplus. Every function returns 0 for success, nonzero for failure. */
#include <iconv.h>
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

typedef void (*CallBack)(void *buffer, short port);

typedef struct {
    int open, remaining;            /* remaining: frames left to capture, -1 for no end */
    unsigned generation;            /* a capture thread runs while this is the value it started with */
    CallBack callback;
    int color, video, channel;
    unsigned char *buffer[2];       /* frames alternate between the two, never freed */
    unsigned char *rgb;             /* the last frame as 32-bit B, G, R, 255, for saving */
    int frames, width, height;      /* frames: captured since the last start */
} Port;

#define MAX_PORTS 4
#define MAX_BYTES (768 * 576 * 4)

static Port ports[MAX_PORTS];
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static const int widths[] = {640, 768, 320, 384, 160, 192}, heights[] = {480, 576, 240, 288, 120, 144};
/* R, G, B: white, yellow, cyan, green, magenta, red, blue, black */
static const unsigned char bars[8][3] = {{255, 255, 255}, {255, 255, 0}, {0, 255, 255}, {0, 255, 0},
                                         {255, 0, 255}, {255, 0, 0}, {0, 0, 255}, {0, 0, 0}};
static const int bytes_per_pixel[] = {2, 1, 2, 3, 4};   /* by colour code: 0 RGB16, 1 Y8, 2 RGB15, 3 RGB24, 4 RGB32 */

/* The port, locked, when it is open; else NULL, unlocked. */
static Port *open_port(short port)
{
    if (port < 0 || port >= MAX_PORTS)
        return NULL;
    pthread_mutex_lock(&lock);
    if (ports[port].open)
        return &ports[port];
    pthread_mutex_unlock(&lock);
    return NULL;
}

static void put_pixel(Port *p, unsigned char *out, unsigned char *rgb, int r, int g, int b)
{
    int v;
    switch (p->color) {
    case 1:
        r = g = b = *out = (77 * r + 150 * g + 29 * b) >> 8;
        break;
    case 2:
        r &= 0xF8, g &= 0xF8, b &= 0xF8;
        v = r << 7 | g << 2 | b >> 3;
        out[0] = v, out[1] = v >> 8;
        break;
    case 0:
        r &= 0xF8, g &= 0xFC, b &= 0xF8;
        v = r << 8 | g << 3 | b >> 3;
        out[0] = v, out[1] = v >> 8;
        break;
    default:
        out[0] = b, out[1] = g, out[2] = r;
        if (p->color == 4)
            out[3] = 255;   /* unused; libgdiplus reads it as alpha */
    }
    rgb[0] = b, rgb[1] = g, rgb[2] = r, rgb[3] = 255;
}

static void draw_frame(Port *p)
{
    int w = widths[p->video], h = heights[p->video], bpp = bytes_per_pixel[p->color], x, y;
    unsigned char *out = p->buffer[p->frames & 1], *rgb = p->rgb;
    int band = p->frames * 4 % h;
    for (y = 0; y < h; y++)
        for (x = 0; x < w; x++, out += bpp, rgb += 4) {
            const unsigned char *bar = bars[(x * 8 / w + p->channel) % 8];
            int invert = (y - band + h) % h < 16 ? 255 : 0;
            put_pixel(p, out, rgb, bar[0] ^ invert, bar[1] ^ invert, bar[2] ^ invert);
        }
    p->width = w, p->height = h;
    p->frames++;
}

static void *capture(void *arg)
{
    Port *p = &ports[(intptr_t)arg % MAX_PORTS];
    unsigned generation = (intptr_t)arg / MAX_PORTS;
    struct timespec period = {0, p->video % 2 ? 1000000000 / 25 : 1000000000 / 30};
    for (;;) {
        nanosleep(&period, NULL);
        pthread_mutex_lock(&lock);
        if (p->generation != generation) {
            pthread_mutex_unlock(&lock);
            return NULL;
        }
        draw_frame(p);
        CallBack callback = p->callback;
        void *buffer = p->buffer[(p->frames - 1) & 1];
        int last = p->remaining > 0 && --p->remaining == 0;
        if (last)
            p->generation++;
        pthread_mutex_unlock(&lock);
        if (callback)
            callback(buffer, p - ports);
        if (last)
            return NULL;
    }
}

int AngeloRTV_Initial(short port)
{
    const char *setting = getenv("ANGELORTV_PORTS");
    if (port < 0 || port >= MAX_PORTS || port >= (setting ? atoi(setting) : MAX_PORTS))
        return 1;
    pthread_mutex_lock(&lock);
    Port *p = &ports[port];
    if (!p->rgb) {
        p->buffer[0] = malloc(MAX_BYTES), p->buffer[1] = malloc(MAX_BYTES);
        p->rgb = malloc(MAX_BYTES);
    }
    p->open = 1;
    pthread_mutex_unlock(&lock);
    return 0;
}

int AngeloRTV_Set_Callback(short port, CallBack callback)
{
    Port *p = open_port(port);
    if (!p)
        return 1;
    p->callback = callback;
    pthread_mutex_unlock(&lock);
    return 0;
}

int AngeloRTV_Set_Color_Format(short port, unsigned char color)
{
    Port *p = color <= 4 ? open_port(port) : NULL;
    if (!p)
        return 1;
    p->color = color;
    pthread_mutex_unlock(&lock);
    return 0;
}

int AngeloRTV_Set_Video_Format(short port, unsigned char video)
{
    Port *p = video <= 5 ? open_port(port) : NULL;
    if (!p)
        return 1;
    p->video = video;
    pthread_mutex_unlock(&lock);
    return 0;
}

int AngeloRTV_Select_Channel(short port, short mask)
{
    Port *p = mask > 0 && mask <= 8 && !(mask & (mask - 1)) ? open_port(port) : NULL;
    if (!p)
        return 1;
    p->channel = ffs(mask) - 1;
    pthread_mutex_unlock(&lock);
    return 0;
}

int AngeloRTV_Capture_Start(short port, int count)
{
    pthread_t thread;
    Port *p = count > 0 || count == -1 ? open_port(port) : NULL;
    if (!p)
        return 1;
    p->remaining = count;
    p->frames = 0;
    int failed = pthread_create(&thread, NULL, capture, (void *)(intptr_t)(++p->generation * MAX_PORTS + port));
    if (!failed)
        pthread_detach(thread);
    pthread_mutex_unlock(&lock);
    return failed;
}

/* Once this returns no callback begins for the port; one already running may still end. */
int AngeloRTV_Capture_Stop(short port)
{
    Port *p = open_port(port);
    if (!p)
        return 1;
    p->generation++;
    pthread_mutex_unlock(&lock);
    return 0;
}

int AngeloRTV_Close(short port)
{
    Port *p = open_port(port);
    if (!p)
        return 1;
    p->generation++;
    p->callback = NULL;
    p->open = 0;
    pthread_mutex_unlock(&lock);
    return 0;
}

int AngeloRTV_Get_Frame(short port, void **image, int *width, int *height, int *status)
{
    Port *p = open_port(port);
    if (!p)
        return 1;
    *image = p->frames ? p->buffer[(p->frames - 1) & 1] : NULL;
    *width = p->width, *height = p->height, *status = p->frames > 0;
    pthread_mutex_unlock(&lock);
    return !*status;
}

/* libgdiplus's flat API, as much of it as saving takes */
typedef struct { uint32_t Data1; uint16_t Data2, Data3; unsigned char Data4[8]; } GUID;
typedef struct { GUID Guid; uint32_t NumberOfValues, Type; void *Value; } EncoderParameter;
typedef struct { uint32_t Count; EncoderParameter Parameter[1]; } EncoderParameters;
typedef struct { uint32_t GdiplusVersion; void *DebugEventCallback; int SuppressBackgroundThread, SuppressExternalCodecs; } GdiplusStartupInput;
int GdiplusStartup(uintptr_t *token, const GdiplusStartupInput *input, void *output);
int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, unsigned char *scan0, void **bitmap);
int GdipSaveImageToFile(void *image, const uint16_t *file, const GUID *encoder, const EncoderParameters *parameters);
int GdipDisposeImage(void *image);

int AngeloRTV_Save_File(short port, const char *file, int type, int quality)
{
    static uintptr_t token;
    static const GdiplusStartupInput startup = {1};
    Port *p = type >= 0 && type <= 2 ? open_port(port) : NULL;
    if (!p)
        return 1;
    /* the TIFF, BMP or JPEG encoder, and the JPEG quality parameter */
    static const int encoders[] = {0x557CF405, 0x557CF400, 0x557CF401};
    GUID encoder = {encoders[type], 0x1A04, 0x11D3, {0x9A, 0x73, 0x00, 0x00, 0xF8, 0x1E, 0xF3, 0x2E}};
    EncoderParameters parameters = {1, {{{0x1D5BE4B5, 0xFA4A, 0x452D, {0x9C, 0xDD, 0x5D, 0xB3, 0x51, 0x05, 0xE7, 0xEB}}, 1, 4, &quality}}};
    uint16_t name[4096] = {0};
    char *in = (char *)file, *out = (char *)name;
    size_t in_left = strlen(file), out_left = sizeof name - 2;
    void *bitmap;
    int failed = 1;
    iconv_t utf16 = iconv_open("UTF-16LE", "UTF-8");   /* libgdiplus takes the file name in UTF-16 */
    iconv(utf16, &in, &in_left, &out, &out_left);
    iconv_close(utf16);
    if (p->frames && (token || !GdiplusStartup(&token, &startup, NULL))
        && !GdipCreateBitmapFromScan0(p->width, p->height, p->width * 4, 0x22009, p->rgb, &bitmap)) {
        failed = GdipSaveImageToFile(bitmap, name, &encoder, type == 2 ? &parameters : NULL);
        GdipDisposeImage(bitmap);
    }
    pthread_mutex_unlock(&lock);
    return failed;
}
