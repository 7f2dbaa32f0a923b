/* Stand-in for Windows' winmm.dll, the multimedia device, which is not to be had here: Mono loads
 * this library in its place. It implements mciSendStringA for the commands that BitSelect sends
 * (open "file" alias A, play A, status A position, stop A, close A) and no more. It plays no
 * sound, since there is no sound device: it reads the length from the WAV header and keeps time
 * from play, reporting the milliseconds played as MCI does. */
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <time.h>

#define MCIERR_INVALID_DEVICE_NAME 263
#define MCIERR_FILE_NOT_FOUND 275
#define MCIERR_UNRECOGNIZED_COMMAND 261

static char alias[64];
static int opened;
static double length_ms, started_ms, stopped_ms;
static int playing;

static double now_ms(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec * 1000.0 + t.tv_nsec / 1e6;
}

static uint32_t le32(const unsigned char *p)
{
    return p[0] | p[1] << 8 | p[2] << 16 | (uint32_t)p[3] << 24;
}

static double position(void)
{
    double pos = playing ? now_ms() - started_ms : stopped_ms;
    return pos > length_ms ? length_ms : pos;
}

int mciSendStringA(const char *command, char *ret, unsigned int retlen, void *callback)
{
    char path[1024], name[64], verb[16], item[16] = "";
    unsigned char header[44];
    (void)callback;

    if (sscanf(command, "open \"%1023[^\"]\" alias %63s", path, name) == 2) {
        FILE *f = fopen(path, "rb");
        size_t n = f ? fread(header, 1, sizeof header, f) : 0;
        if (f)
            fclose(f);
        if (n < sizeof header || memcmp(header, "RIFF", 4) || memcmp(header + 8, "WAVE", 4) || !le32(header + 28))
            return MCIERR_FILE_NOT_FOUND;
        /* The data size over the byte rate. */
        length_ms = le32(header + 40) * 1000.0 / le32(header + 28);
        strcpy(alias, name);
        opened = 1;
        playing = 0;
        stopped_ms = 0;
        return 0;
    }
    if (sscanf(command, "%15s %63s %15s", verb, name, item) < 2 || !opened || strcmp(name, alias))
        return MCIERR_INVALID_DEVICE_NAME;
    if (!strcmp(verb, "play")) {
        started_ms = now_ms() - stopped_ms;
        playing = 1;
    } else if (!strcmp(verb, "status") && !strcmp(item, "position")) {
        if (ret && retlen)
            snprintf(ret, retlen, "%.0f", position());
    } else if (!strcmp(verb, "stop")) {
        stopped_ms = position();
        playing = 0;
    } else if (!strcmp(verb, "close")) {
        opened = 0;
        playing = 0;
    } else {
        return MCIERR_UNRECOGNIZED_COMMAND;
    }
    return 0;
}
