/* Plain stand-in for the native player library youtubeplay, a renderer that is not to be had
 * here. It keeps the state the program reads back, lets the position run with the clock while
 * playing, and prints every call on stderr in one line with its arguments. It draws nothing. */
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <sys/stat.h>
#include <time.h>

#define PLAYER_PLAY 50
#define PLAYER_VOLUME 64
#define PLAYER_MOVEBACK 154
#define PLAYER_MOVEFFWD 155
#define PLAYER_STOP 178
#define NOMINAL_LENGTH 60000 /* ms, for a url that cannot be read */
#define STEP 5000            /* ms moved by one step back or forward */

static int32_t params[256];
static int32_t advanced[256];
static int32_t length, position, fullscreen, extents[4];
static int playing;
static double started; /* clock when position was last taken */

static double now_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec * 1000.0 + ts.tv_nsec / 1e6;
}

/* Brings position up to the clock while playing; stops at the end. */
static void advance(void)
{
    if (!playing)
        return;
    double t = now_ms();
    position += (int32_t)(t - started);
    started = t;
    if (position >= length) {
        position = length;
        playing = 0;
    }
}

static void seek(int64_t to)
{
    advance();
    position = to < 0 ? 0 : to > length ? length : (int32_t)to;
    started = now_ms();
}

static void set_playing(int on)
{
    advance();
    playing = on;
    started = now_ms();
}

/* Length in ms of a local FLV file: the timestamp of its last tag; -1 when it has none. */
static int32_t flv_length(FILE *f)
{
    unsigned char b[11];
    if (fread(b, 1, 3, f) != 3 || memcmp(b, "FLV", 3) != 0 || fseek(f, -4, SEEK_END) != 0 ||
        fread(b, 1, 4, f) != 4)
        return -1;
    long size = ((long)b[0] << 24) | (b[1] << 16) | (b[2] << 8) | b[3];
    if (fseek(f, -4 - size, SEEK_END) != 0 || fread(b, 1, 11, f) != 11)
        return -1;
    return ((int32_t)b[7] << 24) | (b[4] << 16) | (b[5] << 8) | b[6];
}

int32_t youtubeplay_Init(void)
{
    memset(params, 0, sizeof params);
    params[PLAYER_VOLUME] = 50;
    fprintf(stderr, "youtubeplay_Init()\n");
    return 0;
}

int32_t youtubeplay_SetParameter(int32_t param, int32_t val)
{
    fprintf(stderr, "youtubeplay_SetParameter(%d, %d)\n", param, val);
    if (param < 0 || param > 255)
        return 1;
    if (param == PLAYER_PLAY)
        set_playing(val != 0);
    else if (param == PLAYER_STOP)
        set_playing(0);
    else if (param == PLAYER_MOVEBACK)
        seek((int64_t)position - STEP);
    else if (param == PLAYER_MOVEFFWD)
        seek((int64_t)position + STEP);
    params[param] = val;
    return 0;
}

int32_t youtubeplay_GetParameter(int32_t param, int32_t *val)
{
    if (param < 0 || param > 255)
        return 1;
    advance();
    *val = param == PLAYER_PLAY ? playing : params[param];
    fprintf(stderr, "youtubeplay_GetParameter(%d) = %d\n", param, *val);
    return 0;
}

int32_t youtubeplay_SetAdvanced(int32_t param, int32_t val)
{
    fprintf(stderr, "youtubeplay_SetAdvanced(%d, %d)\n", param, val);
    if (param < 0 || param > 255)
        return 1;
    advanced[param] = val;
    return 0;
}

int32_t youtubeplay_Open(const uint16_t *url, int32_t x, int32_t y, int32_t w, int32_t h,
                         int32_t repeat, int32_t hwnd)
{
    char path[4096];
    size_t n = 0;
    /* UTF-16 to UTF-8; a surrogate pair is joined into one code point */
    for (; url && *url && n < sizeof path - 5; url++) {
        uint32_t c = *url;
        if (c >= 0xD800 && c < 0xDC00 && url[1] >= 0xDC00 && url[1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (*++url - 0xDC00);
        if (c < 0x80)
            path[n++] = (char)c;
        else if (c < 0x800)
            path[n++] = (char)(0xC0 | c >> 6), path[n++] = (char)(0x80 | (c & 0x3F));
        else if (c < 0x10000)
            path[n++] = (char)(0xE0 | c >> 12), path[n++] = (char)(0x80 | (c >> 6 & 0x3F)),
            path[n++] = (char)(0x80 | (c & 0x3F));
        else
            path[n++] = (char)(0xF0 | c >> 18), path[n++] = (char)(0x80 | (c >> 12 & 0x3F)),
            path[n++] = (char)(0x80 | (c >> 6 & 0x3F)), path[n++] = (char)(0x80 | (c & 0x3F));
    }
    path[n] = 0;
    fprintf(stderr, "youtubeplay_Open(\"%s\", %d, %d, %d, %d, %d, %d)\n", path, x, y, w, h, repeat, hwnd);

    struct stat st;
    if (n == 0)
        return 1;
    length = NOMINAL_LENGTH;
    if (strstr(path, "://") == NULL) {
        if (stat(path, &st) != 0 || !S_ISREG(st.st_mode))
            return 1;
        FILE *f = fopen(path, "rb");
        if (f == NULL)
            return 1;
        int32_t flv = flv_length(f);
        fclose(f);
        if (flv >= 0)
            length = flv;
    }
    playing = 0;
    position = 0;
    return 0;
}

int32_t youtubeplay_Play(void)
{
    fprintf(stderr, "youtubeplay_Play()\n");
    set_playing(1);
    return 0;
}

int32_t youtubeplay_Close(void)
{
    fprintf(stderr, "youtubeplay_Close()\n");
    playing = 0;
    position = length = 0;
    return 0;
}

int32_t youtubeplay_Process(void)
{
    advance(); /* stops playing at the end */
    fprintf(stderr, "youtubeplay_Process() = %d\n", playing);
    return playing;
}

int32_t youtubeplay_Fullscreen(int32_t fs)
{
    fprintf(stderr, "youtubeplay_Fullscreen(%d)\n", fs);
    fullscreen = fs;
    return 0;
}

int32_t youtubeplay_GetPosition(int32_t *maxpos, int32_t *curpos)
{
    advance();
    *maxpos = length;
    *curpos = position;
    fprintf(stderr, "youtubeplay_GetPosition() = %d, %d\n", length, position);
    return 0;
}

int32_t youtubeplay_SetPosition(int32_t den, int32_t num)
{
    fprintf(stderr, "youtubeplay_SetPosition(%d, %d)\n", den, num);
    if (den == 0)
        return 1;
    seek((int64_t)length * num / den);
    return 0;
}

int32_t youtubeplay_SetExtents(int32_t x, int32_t y, int32_t w, int32_t h)
{
    fprintf(stderr, "youtubeplay_SetExtents(%d, %d, %d, %d)\n", x, y, w, h);
    extents[0] = x, extents[1] = y, extents[2] = w, extents[3] = h;
    return 0;
}

void youtubeplay_SleepTimerReset(void)
{
    fprintf(stderr, "youtubeplay_SleepTimerReset()\n");
}
