/*
 * Stand-in for EncoderDLL.dll, the native media engine of the VB converter (FuncDLL.vb), built
 * by the build as libEncoderDLL.so and mapped for Mono by App.exe.config. Media information,
 * thumbnails and conversion hand on to Debian's ffprobe and ffmpeg and do the real work.
 * Playback into a window (VideoConverter_Render, pause, resume, seek, crop) is a plain stand-in
 * renderer: it draws nothing, keeps the play state and position that callers read and posts the
 * end message. Messages go to the program's windows through the PostMessage of the user32
 * replacement beside this library. The structures mirror StructDLL.vb, which holds the layout.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <libgen.h>
#include <pthread.h>
#include <signal.h>
#include <spawn.h>
#include <stdarg.h>
#include <stddef.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/wait.h>
#include <time.h>
#include <unistd.h>

#define MAX_PATH 260
#define MAX_NAME 64
#define MAX_AUDIO 8
#define NONE_VALUE (-9999)
#define MSG_CONVERTER_END 0x7E9
#define MSG_CONVERTER_CHANGE 0x7EA /* to a list item; wParam is the new ConvertStates value */
#define MSG_RENDER_END 0x7EA       /* to the window given by VideoConverter_SetMsgHWND */
#define STATE_FAILED 5

enum { E_OK, E_FAIL, E_OUTOFMEMORY, E_INVALIDARG, E_FILE_NOT_FOUND, E_OPEN_FILE_FAILED, E_NO_STREAM, E_BUSY = 11 };

typedef struct {
    int32_t m_bAudioStream;
    uint16_t m_audioStreamName[MAX_NAME];
} AudioStremInfo;

typedef struct {
    int32_t m_Width, m_Height;
    int64_t m_Duration;
    int32_t m_FrameRateNum, m_FrameRateDen, m_AudioSteamCnt, m_defaultAudioStream;
    AudioStremInfo m_AudioStreamInfo[MAX_AUDIO];
} MediaInfo;

typedef struct { int32_t arg1, arg2, arg3, arg4, arg5, arg6; } EffectsArgs;

typedef struct {
    int32_t fontColor;
    uint16_t fontName[MAX_NAME];
    int32_t fontSize, fontStyle;
} WaterFontInfo;

typedef struct {
    int32_t watermartType, m_changed_flag, water_X, water_Y, water_W, water_H, transparency;
    uint16_t waterText[MAX_PATH], waterImage[MAX_PATH];
    WaterFontInfo fontInfo;
} WatermarkInfo;

typedef struct {
    int32_t Cbsize;
    uint16_t FileName[MAX_PATH];
    int32_t MediaType;
    MediaInfo Info;
    int64_t MediaStartPos, MediaEndPos;
    int32_t CropX, CropY, CropW, CropH, ViewType, RotateAngle, RotateFlip_X, RotateFlip_Y;
    int32_t Brightness, Contrast, Satruation, EffectID, EffectID_3d;
    EffectsArgs PEffectArgs_3D;
    float Volume;
    int32_t FadeIn_length, FadeOut_length, VideoDisable, AudioDisable, AudioStreamIndex;
    WatermarkInfo WaterMarkInfo;
} MediaItem;

typedef struct {
    int32_t cbSize;
    uint16_t outfile[MAX_PATH], format[MAX_NAME];
    int32_t device, video_disable, audio_disable;
    uint16_t vcodec[MAX_NAME], acodec[MAX_NAME];
    int32_t Width, Height, aspect_width, aspect_height, frame_num, frame_den;
    int32_t video_bitrate, audio_bitrate, audio_sample_rate, audio_channels, audio_sample_bits;
    int64_t m_SplitTime;
    int32_t unregistered;
    uint16_t logofile[MAX_PATH];
} ConvertOption;

_Static_assert(sizeof(MediaInfo) == 1088 && sizeof(WatermarkInfo) == 1208, "StructDLL layout");
_Static_assert(sizeof(MediaItem) == 2944 && offsetof(MediaItem, Info) == 528, "StructDLL layout");
_Static_assert(offsetof(MediaItem, MediaStartPos) == 1616, "StructDLL layout");
_Static_assert(offsetof(MediaItem, WaterMarkInfo) == 1732, "StructDLL layout");
_Static_assert(sizeof(ConvertOption) == 1504 && offsetof(ConvertOption, m_SplitTime) == 968, "StructDLL layout");

/* ---- helpers ---- */

/* UTF-16 (at most max units, or up to NUL) to a new UTF-8 string; backslashes become slashes,
   since the program builds its paths the Windows way. */
static char *utf8(const uint16_t *s, int max)
{
    size_t n = 0, cap = 16;
    char *out = malloc(cap);
    for (int i = 0; s && (max < 0 || i < max) && s[i]; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c < 0xDC00 && (max < 0 || i + 1 < max) && s[i + 1] >= 0xDC00 && s[i + 1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
        if (n + 5 > cap)
            out = realloc(out, cap *= 2);
        if (c == '\\')
            out[n++] = '/';
        else if (c < 0x80)
            out[n++] = c;
        else if (c < 0x800)
            out[n++] = 0xC0 | c >> 6, out[n++] = 0x80 | (c & 63);
        else if (c < 0x10000)
            out[n++] = 0xE0 | c >> 12, out[n++] = 0x80 | (c >> 6 & 63), out[n++] = 0x80 | (c & 63);
        else
            out[n++] = 0xF0 | c >> 18, out[n++] = 0x80 | (c >> 12 & 63), out[n++] = 0x80 | (c >> 6 & 63),
            out[n++] = 0x80 | (c & 63);
    }
    out[n] = 0;
    return out;
}

static int64_t now_us(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec * 1000000LL + t.tv_nsec / 1000;
}

/* Kept loaded: Mono unloads its native libraries at exit, while a player or conversion thread
   may still run in this one. */
__attribute__((constructor)) static void stay_loaded(void)
{
    Dl_info me;
    if (dladdr((void *)stay_loaded, &me) && me.dli_fname)
        dlopen(me.dli_fname, RTLD_NOW | RTLD_NODELETE);
}

/* PostMessage of the user32 replacement, found beside this library. */
static void post(void *hwnd, int msg, intptr_t wparam, intptr_t lparam)
{
    static int (*fn)(void *, int, intptr_t, intptr_t);
    if (!fn) {
        Dl_info me;
        char path[4096];
        if (dladdr((void *)post, &me) && me.dli_fname) {
            snprintf(path, sizeof path, "%s", me.dli_fname);
            char *dir = dirname(path);
            memmove(path, dir, strlen(dir) + 1);
            strncat(path, "/libuser32.so", sizeof path - strlen(path) - 1);
            void *lib = dlopen(path, RTLD_NOW);
            if (lib)
                fn = (int (*)(void *, int, intptr_t, intptr_t))dlsym(lib, "PostMessage");
        }
        if (!fn) {
            fprintf(stderr, "EncoderDLL: no PostMessage to reach window %p\n", hwnd);
            return;
        }
    }
    fn(hwnd, msg, wparam, lparam);
}

typedef struct {
    char **v;
    int n;
} args_t;

static void arg(args_t *a, const char *fmt, ...)
{
    va_list ap;
    va_start(ap, fmt);
    a->v = realloc(a->v, (a->n + 2) * sizeof *a->v);
    if (vasprintf(&a->v[a->n], fmt, ap) < 0)
        a->v[a->n] = strdup("");
    a->v[++a->n] = NULL;
    va_end(ap);
}

static void free_args(args_t *a)
{
    for (int i = 0; i < a->n; i++)
        free(a->v[i]);
    free(a->v);
}

/* Starts argv (searched on PATH); its standard output comes to *out. */
static pid_t spawn(char **argv, int *out)
{
    int fd[2];
    pid_t pid;
    posix_spawn_file_actions_t fa;
    extern char **environ;
    if (pipe(fd))
        return -1;
    posix_spawn_file_actions_init(&fa);
    posix_spawn_file_actions_adddup2(&fa, fd[1], 1);
    posix_spawn_file_actions_addclose(&fa, fd[0]);
    posix_spawn_file_actions_addclose(&fa, fd[1]);
    if (posix_spawnp(&pid, argv[0], &fa, NULL, argv, environ))
        pid = -1;
    posix_spawn_file_actions_destroy(&fa);
    close(fd[1]);
    if (pid < 0)
        close(fd[0]);
    else
        *out = fd[0];
    return pid;
}

/* Exit code of pid, or -1 when it did not exit normally or its status was taken elsewhere. */
static int wait_exit(pid_t pid)
{
    int st;
    while (waitpid(pid, &st, 0) < 0)
        if (errno != EINTR)
            return -1;
    return WIFEXITED(st) ? WEXITSTATUS(st) : -1;
}

/* Runs argv; returns its exit code and its standard output (to be freed) in *text. */
static int run(char **argv, char **text)
{
    int fd;
    size_t len = 0;
    char *buf = NULL;
    FILE *f;
    pid_t pid = spawn(argv, &fd);
    if (pid < 0)
        return -1;
    f = fdopen(fd, "r");
    if (text) {
        char chunk[4096];
        size_t n;
        FILE *mem = open_memstream(&buf, &len);
        while ((n = fread(chunk, 1, sizeof chunk, f)) > 0)
            fwrite(chunk, 1, n, mem);
        fclose(mem);
        *text = buf;
    } else {
        while (fgetc(f) != EOF) {
        }
    }
    fclose(f);
    return wait_exit(pid);
}

static void set_name(uint16_t *dst, const char *src)
{
    int i = 0;
    for (; src[i] && i < MAX_NAME - 1; i++)
        dst[i] = (unsigned char)src[i];
    dst[i] = 0;
}

static void rate(const char *s, int32_t *num, int32_t *den)
{
    int n = 0, d = 0;
    if (sscanf(s, "%d/%d", &n, &d) == 2 && n > 0 && d > 0)
        *num = n, *den = d;
}

/* Fills mi from ffprobe: picture size, frame rate, duration and the audio streams. */
static int probe(const char *file, MediaInfo *mi)
{
    char *out = NULL, *line, *save;
    char *argv[] = {"ffprobe", "-v", "error", "-show_entries",
                    "format=duration:stream=codec_type,codec_name,width,height,avg_frame_rate,r_frame_rate,"
                    "sample_rate,channels:stream_tags=language",
                    "-of", "default", (char *)file, NULL};
    char type[16] = "", codec[32] = "", lang[16] = "", avg[32] = "", raw[32] = "";
    int w = 0, h = 0, sr = 0, ch = 0, video = 0;
    double dur = 0;
    memset(mi, 0, sizeof *mi);
    if (access(file, R_OK))
        return E_FILE_NOT_FOUND;
    if (run(argv, &out) != 0) {
        free(out);
        return E_OPEN_FILE_FAILED;
    }
    for (line = strtok_r(out, "\n", &save); line; line = strtok_r(NULL, "\n", &save)) {
        if (!strcmp(line, "[STREAM]")) {
            type[0] = codec[0] = lang[0] = avg[0] = raw[0] = 0;
            w = h = sr = ch = 0;
        } else if (!strcmp(line, "[/STREAM]")) {
            if (!strcmp(type, "video") && !video && w > 0) {
                video = 1;
                mi->m_Width = w, mi->m_Height = h;
                rate(raw, &mi->m_FrameRateNum, &mi->m_FrameRateDen);
                rate(avg, &mi->m_FrameRateNum, &mi->m_FrameRateDen);
            } else if (!strcmp(type, "audio") && mi->m_AudioSteamCnt < MAX_AUDIO) {
                char name[MAX_NAME];
                AudioStremInfo *a = &mi->m_AudioStreamInfo[mi->m_AudioSteamCnt++];
                snprintf(name, sizeof name, "%d: %s %d Hz %d ch%s%s", mi->m_AudioSteamCnt, codec, sr, ch,
                         lang[0] ? " " : "", lang);
                a->m_bAudioStream = 1;
                set_name(a->m_audioStreamName, name);
            }
        } else {
            sscanf(line, "codec_type=%15s", type);
            sscanf(line, "codec_name=%31s", codec);
            if (strcmp(line, "TAG:language=und"))
                sscanf(line, "TAG:language=%15s", lang);
            sscanf(line, "avg_frame_rate=%31s", avg);
            sscanf(line, "r_frame_rate=%31s", raw);
            sscanf(line, "width=%d", &w);
            sscanf(line, "height=%d", &h);
            sscanf(line, "sample_rate=%d", &sr);
            sscanf(line, "channels=%d", &ch);
            sscanf(line, "duration=%lf", &dur);
        }
    }
    free(out);
    mi->m_Duration = (int64_t)(dur * 1000000);
    return video || mi->m_AudioSteamCnt ? E_OK : E_NO_STREAM;
}

/* Writes the frame at time us of file to bmp as a BMP picture. */
static int frame(const char *file, const char *bmp, int64_t us)
{
    args_t a = {0};
    int rc;
    unlink(bmp);
    arg(&a, "ffmpeg"), arg(&a, "-v"), arg(&a, "error"), arg(&a, "-y");
    arg(&a, "-ss"), arg(&a, "%.6f", us / 1e6), arg(&a, "-i"), arg(&a, "%s", file);
    arg(&a, "-frames:v"), arg(&a, "1"), arg(&a, "-f"), arg(&a, "image2");
    arg(&a, "-c:v"), arg(&a, "bmp"), arg(&a, "-pix_fmt"), arg(&a, "bgr24"), arg(&a, "%s", bmp);
    rc = run(a.v, NULL) == 0 && access(bmp, R_OK) == 0 ? E_OK : E_FAIL;
    free_args(&a);
    return rc;
}

/* ---- media information ---- */

int VideoConverter_GetMediaInfo(const uint16_t *fileName, const uint16_t *bmpPath, MediaInfo **info, int videodisable)
{
    char *file = utf8(fileName, -1), *bmp = utf8(bmpPath, -1);
    MediaInfo *mi = calloc(1, sizeof *mi);
    int rc = probe(file, mi);
    if (rc == E_OK && !videodisable && mi->m_Width > 0) {
        int64_t at = mi->m_Duration / 2 < 1000000 ? mi->m_Duration / 2 : 1000000;
        frame(file, bmp, at);
    }
    *info = mi; /* copied by the caller and kept no longer than the program */
    free(file), free(bmp);
    return rc;
}

int VideoConverter_GetMediaInfo2(const uint16_t *fileName, const uint16_t *bmpPath, MediaInfo **info, int64_t time)
{
    char *file = utf8(fileName, -1), *bmp = utf8(bmpPath, -1);
    MediaInfo *mi = calloc(1, sizeof *mi);
    int rc = probe(file, mi);
    if (rc == E_OK)
        rc = mi->m_Width > 0 && time < mi->m_Duration ? frame(file, bmp, time) : E_NO_STREAM;
    *info = mi;
    free(file), free(bmp);
    return rc;
}

/* ---- engine state: one conversion or one playback at a time ---- */

enum { IDLE, CONVERTING, RENDERING };
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static int mode = IDLE;
/* conversion */
static pthread_t conv_thread;
static int conv_thread_live, conv_aborted;
static pid_t conv_pid;
static int64_t conv_time, conv_duration;
/* stand-in renderer */
static int playing, paused;
static unsigned render_gen;
static int64_t play_pos, play_start, play_duration;
static void *msg_hwnd;
static int crop_x, crop_y, crop_w, crop_h;
static MediaItem *play_items; /* what plays, for the snapshot */
static int play_count;

static int64_t play_position(void)
{
    int64_t p = play_pos + (playing && !paused ? now_us() - play_start : 0);
    return p < play_duration ? p : play_duration;
}

int64_t VideoConverter_GetCurrentTime(void)
{
    int64_t t;
    pthread_mutex_lock(&lock);
    t = mode == CONVERTING ? conv_time : mode == RENDERING ? play_position() : 0;
    pthread_mutex_unlock(&lock);
    return t;
}

int64_t VideoConverter_GetDuration(void)
{
    int64_t t;
    pthread_mutex_lock(&lock);
    t = mode == CONVERTING ? conv_duration : mode == RENDERING ? play_duration : 0;
    pthread_mutex_unlock(&lock);
    return t > 0 ? t : 1;
}

/* Stops the conversion (its end message follows from the conversion thread) and playback. */
int VideoConverter_Abort(void)
{
    pthread_mutex_lock(&lock);
    playing = paused = 0;
    render_gen++;
    if (conv_thread_live) {
        conv_aborted = 1;
        if (conv_pid > 0)
            kill(conv_pid, SIGKILL);
    }
    pthread_mutex_unlock(&lock);
    return E_OK;
}

/* ---- conversion ---- */

typedef struct {
    args_t args;
    void *hwnd;
    char *outfile, *textfile;
    int split;
} job_t;

static const char *layout(int channels)
{
    return channels == 1 ? "mono" : channels == 6 ? "5.1" : "stereo";
}

static int even(double v)
{
    int i = (int)(v + 0.5);
    return i < 2 ? 2 : i & ~1;
}

/* Video edits of one item, from input label `in` to `[v<i>]`: crop, watermark, flip and
   rotation, colour, effect, 3D, then fitted into the output size with the item's view aspect. */
static void video_chain(FILE *g, args_t *a, int *inputs, const MediaItem *it, const MediaInfo *src, int i,
                        const char *in, int W, int H, double fps, int sar_w, int sar_h, job_t *job)
{
    int cw = it->CropW > 0 ? it->CropW : src->m_Width, ch = it->CropH > 0 ? it->CropH : src->m_Height;
    const WatermarkInfo *wm = &it->WaterMarkInfo;
    double dar;
    int fw, fh, angle = ((it->RotateAngle % 360) + 360) % 360;
    fprintf(g, "%sformat=yuv420p", in);
    if (cw != src->m_Width || ch != src->m_Height || it->CropX || it->CropY)
        fprintf(g, ",crop=%d:%d:%d:%d", cw, ch, it->CropX, it->CropY);
    if (wm->watermartType == 1 && wm->waterImage[0] && wm->water_W > 0 && wm->water_H > 0) {
        char *img = utf8(wm->waterImage, MAX_PATH);
        arg(a, "-i"), arg(a, "%s", img);
        free(img);
        fprintf(g, "[p%d];[%d:v]scale=%d:%d,format=rgba,colorchannelmixer=aa=%.3f[w%d];[p%d][w%d]overlay=%d:%d",
                i, (*inputs)++, wm->water_W, wm->water_H, wm->transparency / 255.0, i, i, i, wm->water_X, wm->water_Y);
    } else if (wm->watermartType == 2 && wm->waterText[0]) {
        char *text = utf8(wm->waterText, MAX_PATH), *font = utf8(wm->fontInfo.fontName, MAX_NAME);
        char path[] = "/tmp/EncoderDLL-text-XXXXXX";
        int fd = mkstemp(path);
        if (fd >= 0) {
            if (write(fd, text, strlen(text)) < 0)
                perror("EncoderDLL: watermark text");
            close(fd);
            for (char *c = font; *c; c++)
                if (*c == '\'' || *c == ':' || *c == '\\')
                    *c = ' ';
            fprintf(g, ",drawtext=textfile=%s:font='%s':fontsize=%d:fontcolor=0x%06X@%.3f:x=%d:y=%d", path, font,
                    wm->water_H > 0 ? wm->water_H : wm->fontInfo.fontSize, wm->fontInfo.fontColor & 0xFFFFFF,
                    wm->transparency / 255.0, wm->water_X, wm->water_Y);
            if (job->textfile)
                unlink(job->textfile);
            free(job->textfile);
            job->textfile = strdup(path);
        }
        free(text), free(font);
    }
    if (it->RotateFlip_X)
        fprintf(g, ",hflip");
    if (it->RotateFlip_Y)
        fprintf(g, ",vflip");
    /* The clockwise button adds 270 and the anticlockwise one 90 (VideoEditForm.Effects.vb). */
    if (angle == 90)
        fprintf(g, ",transpose=cclock");
    else if (angle == 180)
        fprintf(g, ",hflip,vflip");
    else if (angle == 270)
        fprintf(g, ",transpose=clock");
    if (angle == 90 || angle == 270) {
        int t = cw;
        cw = ch, ch = t;
    }
    if (it->Brightness || it->Contrast || it->Satruation)
        fprintf(g, ",eq=brightness=%.3f:contrast=%.3f:saturation=%.3f", it->Brightness / 400.0,
                1 + it->Contrast / 200.0, 1 + it->Satruation / 200.0);
    /* StructDLL.Effects: No_Effect, Gray, Emboss, Negative, Old_Film, Sharpen, Blur. */
    static const char *effects[] = {
        "", ",hue=s=0",
        ",convolution=-2 -1 0 -1 1 1 0 1 2:-2 -1 0 -1 1 1 0 1 2:-2 -1 0 -1 1 1 0 1 2:-2 -1 0 -1 1 1 0 1 2",
        ",negate", ",colorchannelmixer=.393:.769:.189:0:.349:.686:.168:0:.272:.534:.131,noise=alls=20:allf=t",
        ",unsharp=5:5:1.5", ",boxblur=3:1"};
    if (it->EffectID > 0 && it->EffectID < (int)(sizeof effects / sizeof *effects))
        fprintf(g, "%s", effects[it->EffectID]);
    if (it->EffectID_3d > 0 && it->PEffectArgs_3D.arg1 != NONE_VALUE) {
        /* A second view shifted by the depth makes the pair the stereo3d filter arranges. */
        /* StructDLL.Effects_3D: off, red/cyan, red/green, red/blue, yellow/blue, side by side,
           top and bottom. */
        static const char *out3d[] = {"", "arcc", "argg", "arbg", "aybc", "sbsl", "abl"};
        int d = abs(it->PEffectArgs_3D.arg1) + 1;
        if (it->EffectID_3d < (int)(sizeof out3d / sizeof *out3d))
            fprintf(g, ",split[l%d][r%d];[r%d]crop=iw-%d:ih:%d:0,pad=iw+%d:ih[s%d];[l%d][s%d]hstack,stereo3d=sbsl:%s",
                    i, i, i, d, d, d, i, i, i, out3d[it->EffectID_3d]);
        if (it->EffectID_3d == 5)
            cw *= 2;
        else if (it->EffectID_3d == 6)
            ch *= 2;
    }
    dar = it->ViewType == 1 ? 4.0 / 3 : it->ViewType == 2 ? 16.0 / 9 : (double)cw / ch;
    if ((double)W / H > dar)
        fh = H, fw = even(H * dar);
    else
        fw = W, fh = even(W / dar);
    fprintf(g, ",scale=%d:%d,pad=%d:%d:%d:%d,setsar=%d/%d,fps=%.6f,format=yuv420p[v%d];", fw, fh, W, H, (W - fw) / 2, (H - fh) / 2,
            sar_w, sar_h, fps, i);
}

/* Builds the ffmpeg command: every item (a span of one input) with its edits, joined in order
   into one output with the options' codecs, size, rate, bitrates and split time. */
static int build(job_t *job, const MediaItem *items, int count, const ConvertOption *o, int64_t *total)
{
    args_t *a = &job->args;
    char *graph = NULL, *vcodec = utf8(o->vcodec, MAX_NAME), *acodec = utf8(o->acodec, MAX_NAME);
    char *format = utf8(o->format, MAX_NAME), *logo = utf8(o->logofile, MAX_PATH);
    size_t glen;
    FILE *g = open_memstream(&graph, &glen);
    int inputs = 0, video = !o->video_disable, audio = !o->audio_disable, rc = E_OK;
    int W = o->Width, H = o->Height, rate = o->audio_sample_rate > 0 ? o->audio_sample_rate : 44100;
    int channels = o->audio_channels > 0 ? o->audio_channels : 2;
    double fps = o->frame_den > 0 && o->frame_num > 0 ? (double)o->frame_den / o->frame_num : 0;
    MediaInfo *src = calloc(count, sizeof *src);

    arg(a, "ffmpeg"), arg(a, "-v"), arg(a, "error"), arg(a, "-nostdin"), arg(a, "-y");
    arg(a, "-progress"), arg(a, "pipe:1"), arg(a, "-nostats");
    *total = 0;
    for (int i = 0; i < count && rc == E_OK; i++) {
        char *file = utf8(items[i].FileName, MAX_PATH);
        rc = probe(file, &src[i]);
        free(file);
    }
    for (int i = 0; i < count && rc == E_OK; i++) {
        const MediaItem *it = &items[i];
        int64_t len = it->MediaEndPos - it->MediaStartPos;
        int hasv = !it->VideoDisable && src[i].m_Width > 0, hasa = !it->AudioDisable && src[i].m_AudioSteamCnt > 0;
        int stream = it->AudioStreamIndex >= 0 && it->AudioStreamIndex < src[i].m_AudioSteamCnt ? it->AudioStreamIndex : 0;
        char *file = utf8(it->FileName, MAX_PATH), in[32];
        if (len <= 0)
            len = src[i].m_Duration - it->MediaStartPos;
        *total += len;
        if (W <= 0 || H <= 0) {
            W = even(it->CropW > 0 ? it->CropW : src[i].m_Width > 0 ? src[i].m_Width : 320);
            H = even(it->CropH > 0 ? it->CropH : src[i].m_Height > 0 ? src[i].m_Height : 240);
        }
        if (fps <= 0)
            fps = src[i].m_FrameRateDen > 0 ? (double)src[i].m_FrameRateNum / src[i].m_FrameRateDen : 25;
        if (it->MediaStartPos > 0)
            arg(a, "-ss"), arg(a, "%.6f", it->MediaStartPos / 1e6);
        arg(a, "-t"), arg(a, "%.6f", len / 1e6), arg(a, "-i"), arg(a, "%s", file);
        free(file);
        int k = inputs++;
        if (video) {
            if (hasv) {
                snprintf(in, sizeof in, "[%d:v:0]", k);
                video_chain(g, a, &inputs, it, &src[i], i, in, W, H, fps,
                            o->aspect_width > 0 && o->aspect_height > 0 ? o->aspect_width : 1,
                            o->aspect_width > 0 && o->aspect_height > 0 ? o->aspect_height : 1, job);
            } else
                fprintf(g, "color=c=black:s=%dx%d:r=%.6f:d=%.6f,format=yuv420p,setsar=1[v%d];", W, H, fps, len / 1e6, i);
        }
        if (audio) {
            if (hasa)
                fprintf(g, "[%d:a:%d]", k, stream);
            else
                fprintf(g, "anullsrc=r=%d:cl=%s,atrim=duration=%.6f", rate, layout(channels), len / 1e6);
            fprintf(g, "%svolume=%.3f", hasa ? "" : ",", it->Volume > 0 ? it->Volume : 1);
            if (it->FadeIn_length > 0)
                fprintf(g, ",afade=t=in:st=0:d=%d", it->FadeIn_length);
            if (it->FadeOut_length > 0)
                fprintf(g, ",afade=t=out:st=%.6f:d=%d", len / 1e6 - it->FadeOut_length, it->FadeOut_length);
            fprintf(g, ",aresample=%d,aformat=channel_layouts=%s[a%d];", rate, layout(channels), i);
        }
    }
    for (int i = 0; i < count; i++) {
        if (video)
            fprintf(g, "[v%d]", i);
        if (audio)
            fprintf(g, "[a%d]", i);
    }
    fprintf(g, "concat=n=%d:v=%d:a=%d%s%s", count, video, audio, video ? "[vc]" : "", audio ? "[ao]" : "");
    if (video && o->unregistered && logo[0] && access(logo, R_OK) == 0) {
        arg(a, "-i"), arg(a, "%s", logo);
        fprintf(g, ";[%d:v]scale=w='min(iw,%d)':h=-1[logo];[vc][logo]overlay=(W-w)/2:(H-h)/2[vo]", inputs++, W / 2);
    } else if (video)
        fprintf(g, ";[vc]null[vo]");
    fclose(g);
    arg(a, "-filter_complex"), arg(a, "%s", graph);
    if (video) {
        arg(a, "-map"), arg(a, "[vo]");
        if (vcodec[0])
            arg(a, "-c:v"), arg(a, "%s", vcodec);
        if (o->video_bitrate > 0)
            arg(a, "-b:v"), arg(a, "%d", o->video_bitrate);
    }
    if (audio) {
        arg(a, "-map"), arg(a, "[ao]");
        if (acodec[0])
            arg(a, "-c:a"), arg(a, "%s", acodec);
        if (o->audio_bitrate > 0)
            arg(a, "-b:a"), arg(a, "%d", o->audio_bitrate);
        arg(a, "-ar"), arg(a, "%d", rate), arg(a, "-ac"), arg(a, "%d", channels);
    }
    if (o->m_SplitTime > 0 && o->m_SplitTime < *total) {
        /* name.ext becomes name_1.ext, name_2.ext, ... */
        char *dot = strrchr(job->outfile, '.'), *slash = strrchr(job->outfile, '/');
        int stem = dot && (!slash || dot > slash) ? dot - job->outfile : (int)strlen(job->outfile);
        char *pattern = NULL;
        size_t plen;
        FILE *p = open_memstream(&pattern, &plen);
        for (int i = 0; i < stem; i++)
            fprintf(p, job->outfile[i] == '%' ? "%%%%" : "%c", job->outfile[i]);
        fprintf(p, "_%%d%s", job->outfile + stem);
        fclose(p);
        if (video)
            arg(a, "-force_key_frames"), arg(a, "expr:gte(t,n_forced*%.6f)", o->m_SplitTime / 1e6);
        arg(a, "-f"), arg(a, "segment"), arg(a, "-segment_time"), arg(a, "%.6f", o->m_SplitTime / 1e6);
        arg(a, "-segment_start_number"), arg(a, "1"), arg(a, "-reset_timestamps"), arg(a, "1");
        if (format[0])
            arg(a, "-segment_format"), arg(a, "%s", format);
        arg(a, "%s", pattern);
        free(job->outfile);
        job->outfile = pattern;
        job->split = 1;
    } else {
        if (format[0])
            arg(a, "-f"), arg(a, "%s", format);
        arg(a, "%s", job->outfile);
    }
    free(graph), free(vcodec), free(acodec), free(format), free(logo), free(src);
    return rc;
}

/* Removes the output of a stopped or failed conversion (each piece of a split one). */
static void remove_output(job_t *job)
{
    if (!job->split) {
        unlink(job->outfile);
        return;
    }
    for (int i = 1;; i++) {
        char name[4200];
        snprintf(name, sizeof name, job->outfile, i);
        if (unlink(name))
            break;
    }
}

static void *convert_main(void *p)
{
    job_t *job = p;
    int fd, code = -1, ended = 0, aborted;
    char *line = NULL;
    size_t cap = 0;
    long long us;
    pid_t pid = spawn(job->args.v, &fd);
    pthread_mutex_lock(&lock);
    conv_pid = pid;
    if (conv_aborted && pid > 0)
        kill(pid, SIGKILL);
    pthread_mutex_unlock(&lock);
    if (pid > 0) {
        FILE *f = fdopen(fd, "r");
        while (getline(&line, &cap, f) > 0) {
            if (sscanf(line, "out_time_us=%lld", &us) == 1 && us >= 0) {
                pthread_mutex_lock(&lock);
                conv_time = us < conv_duration ? us : conv_duration;
                pthread_mutex_unlock(&lock);
            } else if (!strncmp(line, "progress=end", 12))
                ended = 1;
        }
        fclose(f);
        free(line);
        code = wait_exit(pid);
    }
    pthread_mutex_lock(&lock);
    conv_pid = 0;
    aborted = conv_aborted;
    if (!aborted && (code == 0 || (code < 0 && pid > 0 && ended)))
        conv_time = conv_duration;
    else
        code = 1;
    pthread_mutex_unlock(&lock);
    if (code)
        remove_output(job);
    if (code && !aborted)
        post(job->hwnd, MSG_CONVERTER_CHANGE, STATE_FAILED, 0);
    if (job->textfile)
        unlink(job->textfile);
    post(job->hwnd, MSG_CONVERTER_END, 0, 0);
    free_args(&job->args);
    free(job->outfile), free(job->textfile), free(job);
    return NULL;
}

/* Starts converting count items into the options' output file and returns at once; the item
   window hMsg gets MSG_CONVERTER_END when the conversion ends or is stopped, after a
   MSG_CONVERTER_CHANGE to failed when it failed. Inputs that can't be read fail at once. */
int VideoConverter_Convert(const MediaItem *items, int count, const ConvertOption *option, void *hRendParent,
                           int rendWidth, int rendHeight, void *hMsg)
{
    job_t *job;
    int64_t total;
    int rc;
    (void)hRendParent, (void)rendWidth, (void)rendHeight;
    if (!items || count <= 0 || !option)
        return E_INVALIDARG;
    pthread_mutex_lock(&lock);
    int live = conv_thread_live;
    conv_thread_live = 0;
    pthread_mutex_unlock(&lock);
    if (live)
        pthread_join(conv_thread, NULL);
    job = calloc(1, sizeof *job);
    job->hwnd = hMsg;
    job->outfile = utf8(option->outfile, MAX_PATH);
    rc = build(job, items, count, option, &total);
    if (rc != E_OK) {
        free_args(&job->args);
        if (job->textfile)
            unlink(job->textfile);
        free(job->outfile), free(job->textfile), free(job);
        return rc;
    }
    pthread_mutex_lock(&lock);
    mode = CONVERTING;
    conv_aborted = 0;
    conv_time = 0;
    conv_duration = total;
    playing = 0;
    if (pthread_create(&conv_thread, NULL, convert_main, job) == 0)
        conv_thread_live = 1;
    else
        rc = E_FAIL;
    pthread_mutex_unlock(&lock);
    return rc;
}

/* ---- stand-in renderer ---- */

static void *render_main(void *p)
{
    unsigned gen = (unsigned)(uintptr_t)p;
    for (;;) {
        void *hwnd = NULL;
        usleep(40000);
        pthread_mutex_lock(&lock);
        if (gen != render_gen || !playing) {
            pthread_mutex_unlock(&lock);
            return NULL;
        }
        if (play_position() >= play_duration) {
            play_pos = play_duration;
            playing = 0;
            hwnd = msg_hwnd;
        }
        pthread_mutex_unlock(&lock);
        if (hwnd) {
            post(hwnd, MSG_RENDER_END, 0, 0);
            return NULL;
        }
    }
}

int VideoConverter_Render(const MediaItem *items, void *hParent, int width, int height, int count, void *hCropParent,
                          int cropWidth, int cropHeight)
{
    pthread_t t;
    int64_t total = 0;
    (void)hParent, (void)width, (void)height, (void)hCropParent, (void)cropWidth, (void)cropHeight;
    if (!items || count <= 0)
        return E_INVALIDARG;
    for (int i = 0; i < count; i++)
        total += items[i].MediaEndPos - items[i].MediaStartPos;
    pthread_mutex_lock(&lock);
    if (conv_thread_live && conv_pid > 0) {
        pthread_mutex_unlock(&lock);
        return E_BUSY;
    }
    mode = RENDERING;
    free(play_items);
    play_items = malloc(count * sizeof *play_items);
    memcpy(play_items, items, count * sizeof *play_items);
    play_count = count;
    play_duration = total;
    play_pos = 0;
    play_start = now_us();
    playing = 1, paused = 0;
    pthread_create(&t, NULL, render_main, (void *)(uintptr_t)++render_gen);
    pthread_detach(t);
    pthread_mutex_unlock(&lock);
    return E_OK;
}

int VideoConverter_Pause(void)
{
    int rc = E_FAIL;
    pthread_mutex_lock(&lock);
    if (playing) {
        play_pos = play_position();
        paused = 1;
        rc = E_OK;
    }
    pthread_mutex_unlock(&lock);
    return rc;
}

int VideoConverter_Resume(void)
{
    int rc = E_FAIL;
    pthread_mutex_lock(&lock);
    if (playing) {
        play_start = now_us();
        paused = 0;
        rc = E_OK;
    }
    pthread_mutex_unlock(&lock);
    return rc;
}

int VideoConverter_RenderSeek(int64_t time)
{
    int rc = E_FAIL;
    pthread_mutex_lock(&lock);
    if (playing) {
        play_pos = time < 0 ? 0 : time < play_duration ? time : play_duration;
        play_start = now_us();
        rc = E_OK;
    }
    pthread_mutex_unlock(&lock);
    return rc;
}

void VideoConverter_Render_SetCrop(int x, int y, int w, int h)
{
    pthread_mutex_lock(&lock);
    crop_x = x, crop_y = y, crop_w = w, crop_h = h;
    pthread_mutex_unlock(&lock);
}

void VideoConverter_SetMsgHWND(void *hwnd)
{
    pthread_mutex_lock(&lock);
    msg_hwnd = hwnd;
    pthread_mutex_unlock(&lock);
}

/* The frame at the player's position, from ffmpeg, as 32-bit BGRX rows (System.Drawing's
   Format32bppRgb) in a buffer kept until the next call; a null buffer when there is none. */
int VideoConverter_GetCurrentBitmap(void **buffer, int *width, int *height, int *stride, int *format)
{
    static uint8_t *picture;
    args_t a = {0};
    char *file = NULL;
    int fd, w = 0, h = 0;
    size_t size = 0, got = 0;
    ssize_t n;
    pthread_mutex_lock(&lock);
    if (mode == RENDERING && play_items) {
        int64_t at = play_position();
        int i = 0;
        for (; i < play_count - 1 && at >= play_items[i].MediaEndPos - play_items[i].MediaStartPos; i++)
            at -= play_items[i].MediaEndPos - play_items[i].MediaStartPos;
        w = play_items[i].Info.m_Width, h = play_items[i].Info.m_Height;
        file = utf8(play_items[i].FileName, MAX_PATH);
        arg(&a, "ffmpeg"), arg(&a, "-v"), arg(&a, "error"), arg(&a, "-ss");
        arg(&a, "%.6f", (play_items[i].MediaStartPos + at) / 1e6), arg(&a, "-i"), arg(&a, "%s", file);
        arg(&a, "-frames:v"), arg(&a, "1"), arg(&a, "-f"), arg(&a, "rawvideo"), arg(&a, "-pix_fmt"), arg(&a, "bgra"), arg(&a, "-");
    }
    pthread_mutex_unlock(&lock);
    free(picture);
    picture = NULL;
    if (w > 0 && h > 0) {
        pid_t pid = spawn(a.v, &fd);
        size = (size_t)w * h * 4;
        picture = malloc(size);
        while (pid > 0 && got < size && (n = read(fd, picture + got, size - got)) > 0)
            got += n;
        if (pid > 0)
            close(fd), wait_exit(pid);
        if (got < size)
            free(picture), picture = NULL;
    }
    free_args(&a);
    free(file);
    *buffer = picture;
    *width = picture ? w : 0, *height = picture ? h : 0, *stride = w * 4;
    *format = 0x22009; /* PixelFormat.Format32bppRgb */
    return picture ? E_OK : E_FAIL;
}
