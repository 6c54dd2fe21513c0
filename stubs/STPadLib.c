/*
 * Stand-in for the signature pads' native driver library (libSTPadLib.so).
 *
 * This is not the device's library: the pads and their driver are hardware, so this plain
 * replacement lets obsanor.STPadLibNet run without them. It keeps real state and computes its
 * answers from its inputs:
 *   - the attached pads are the lines of the text file named by STPADLIB_DEVICES
 *     ("type serial firmware comport", comport 0 = USB; '#' starts a comment line);
 *   - every call that changes a pad appends one line ("serial call arguments") to the file named
 *     by STPADLIB_LOG, or to STPadLib.log in the folder set by ControlSetLogDirectory;
 *   - events come from its own driver thread: DeviceDisconnected when an open pad's line leaves
 *     the devices file, SignatureDataReceived and SensorHotSpotPressed from pen input (mouse
 *     drags on an STPadLibControl), SensorTimeoutOccured when a sensor timer expires,
 *     DisplayScrollPosChanged after a scroll;
 *   - what a stand-in pad cannot do (RSA, PDF, NFC, secure mode, sign data, display snapshots,
 *     service mode, passwords, IP pads) answers STPAD_ERR_NOT_SUPPORTED.
 */
#include <pthread.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

typedef void (*CallbackPtr)(int nEvent, void *pData, int nDataSize, void *pCustomPar);

/* events raised through the library's callback */
#define EV_DEVICE_DISCONNECTED 0
#define EV_SIGNATURE_DATA 1
#define EV_HOTSPOT_PRESSED 2
#define EV_TIMEOUT 3
#define EV_SCROLL_POS_CHANGED 4
/* raised through a control's callback when the control needs a library object */
#define EV_CTRL_NEEDS_LIB 5

#define STPAD_ERR_INDEX -3
#define STPAD_ERR_NOT_OPEN -4
#define STPAD_ERR_ALREADY_OPEN -5
#define STPAD_ERR_DISCONNECTED -6
#define STPAD_ERR_FILE -7
#define STPAD_ERR_PARAMETER -8
#define STPAD_ERR_NOT_SUPPORTED -9
#define STPAD_ERR_NO_SIGNATURE -10
#define STPAD_ERR_NOT_CAPTURING -11
#define STPAD_ERR_BUFFER -12
#define STPAD_ERR_NO_LIBRARY -118

#define MAX_PADS 64
#define MAX_STORES 64
#define MAX_HOTSPOTS 32
#define FIRST_STORE 3 /* DisplayTarget.Reserved1; 0..2 are foreground, background, overlay */
#define PEN_PRESSURE 512
#define SCROLL_STEP 10

typedef struct {
    int type;
    char serial[64];
    char version[32];
    int port;
} PadInfo;

typedef struct {
    int x, y, pressure, time;
} PenPoint;

typedef struct {
    int left, top, width, height;
    int mode;   /* HotSpotMode: 0 inactive, 1 active, 2 invert off */
    int scroll; /* -1 plain hotspot, else ScrollOption */
} HotSpot;

typedef struct Lib Lib;
typedef struct Ctrl Ctrl;

struct Lib {
    Lib *next;
    CallbackPtr callback;
    void *custom;
    Ctrl *ctrl;
    char appName[256];
    char logDirectory[1024];
    int ledDefault, scrollSpeed, rotation;
    int useHid, useSerial;
    PadInfo list[MAX_PADS];
    int count, enumerated;
    /* the open pad */
    int openIndex, disconnected;
    PadInfo dev;
    int target;
    unsigned char reserved[MAX_STORES];
    int fontSize;
    unsigned fontColor, penColor;
    int penWidth, scrollX, scrollY, sampleRate;
    int signLeft, signTop, signWidth, signHeight;
    HotSpot hotspots[MAX_HOTSPOTS];
    int hotspotCount, pressedHotspot;
    char slideList[1024], slideDurations[1024], standby[1100];
    /* sensor timer */
    int timerOn, timerBefore, timerAfter, timerOption, timerActivity;
    long long timerStart, timerLast;
    /* signature */
    int capturing;
    long long captureStart;
    PenPoint *points;
    int pointCount, pointCapacity;
};

struct Ctrl {
    pthread_mutex_t lock;
    CallbackPtr callback;
    void *custom;
    Lib *lib;
    void *handle;
    int width, height;
    unsigned backColor, rectColor, penColor;
    short penWidth, mirror;
    int shownFrom;
};

typedef struct Event {
    struct Event *next;
    Lib *lib;
    CallbackPtr callback;
    void *custom;
    int id, count;
    int data[4];
} Event;

static pthread_mutex_t g_lock = PTHREAD_MUTEX_INITIALIZER;
static pthread_cond_t g_cond = PTHREAD_COND_INITIALIZER;
static pthread_t g_thread;
static int g_threadStarted;
static Lib *g_libs;
static Event *g_events, *g_eventsTail;
static Lib *g_delivering;
static __thread int t_isDeliveryThread;

static long long now_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (long long)ts.tv_sec * 1000 + ts.tv_nsec / 1000000;
}

/* ---------------------------------------------------------------- pads and the log */

static int model_of(int type)
{
    switch (type) {
    case 1: case 2: return 'S';
    case 11: case 12: return 'O';
    case 15: case 16: return 'G';
    case 21: case 22: return 'D';
    case 31: case 32: return 'A';
    }
    return 0;
}

static void display_size(int type, int *width, int *height)
{
    switch (model_of(type)) {
    case 'A': *width = 768; *height = 1366; break;
    case 'O': *width = 640; *height = 480; break;
    case 'G': *width = 800; *height = 480; break;
    case 'D': *width = 1280; *height = 800; break;
    case 'S': *width = 320; *height = 160; break;
    default: *width = 0; *height = 0;
    }
}

static int store_count(int type)
{
    switch (model_of(type)) {
    case 'D': return 31;
    case 'S': return 0;
    case 0: return 0;
    }
    return 10;
}

/* bits as PadCapabilities reads them */
static int capabilities(int type)
{
    switch (model_of(type)) {
    case 'S': return 0x002;
    case 'O': return 0x01F;
    case 'G': return 0x01B;
    case 'D': return 0x01F;
    case 'A': return 0x01F;
    }
    return 0;
}

static int read_devices(PadInfo *pads, int max)
{
    const char *path = getenv("STPADLIB_DEVICES");
    FILE *file = path ? fopen(path, "r") : NULL;
    char line[512];
    int n = 0;
    if (!file)
        return 0;
    while (n < max && fgets(line, sizeof line, file)) {
        PadInfo pad;
        if (line[0] == '#')
            continue;
        if (sscanf(line, "%d %63s %31s %d", &pad.type, pad.serial, pad.version, &pad.port) == 4)
            pads[n++] = pad;
    }
    fclose(file);
    return n;
}

static void log_line(Lib *lib, const char *format, ...)
{
    const char *path = getenv("STPADLIB_LOG");
    char fromDirectory[1100];
    FILE *file;
    va_list args;
    if ((!path || !*path) && lib->logDirectory[0]) {
        snprintf(fromDirectory, sizeof fromDirectory, "%s/STPadLib.log", lib->logDirectory);
        path = fromDirectory;
    }
    if (!path || !*path || !(file = fopen(path, "a")))
        return;
    fprintf(file, "%s ", lib->openIndex >= 0 ? lib->dev.serial : "-");
    va_start(args, format);
    vfprintf(file, format, args);
    va_end(args);
    fputc('\n', file);
    fclose(file);
}

static int copy_out(const char *text, char *buffer, int size)
{
    int length = (int)strlen(text);
    if (buffer && size > 0) {
        strncpy(buffer, text, size - 1);
        buffer[size - 1] = 0;
    }
    return length;
}

static int readable(const char *path)
{
    FILE *file = path ? fopen(path, "rb") : NULL;
    if (!file)
        return 0;
    fclose(file);
    return 1;
}

/* ---------------------------------------------------------------- the driver thread */

static void queue_event(Lib *lib, int id, int count, int a, int b, int c, int d)
{
    Event *event = calloc(1, sizeof *event);
    event->lib = lib;
    event->id = id;
    event->count = count;
    event->data[0] = a;
    event->data[1] = b;
    event->data[2] = c;
    event->data[3] = d;
    if (g_eventsTail)
        g_eventsTail->next = event;
    else
        g_events = event;
    g_eventsTail = event;
    pthread_cond_broadcast(&g_cond);
}

static void cancel_signature(Lib *lib);

static void check_timer(Lib *lib, long long now)
{
    int expired;
    if (!lib->timerOn)
        return;
    expired = lib->timerActivity ? now - lib->timerLast >= lib->timerAfter
                                 : now - lib->timerStart >= lib->timerBefore;
    if (!expired)
        return;
    lib->timerOn = 0;
    if (lib->timerOption == 1 && lib->pointCount > 0)
        lib->capturing = 0; /* confirm */
    else if (lib->timerOption != 0)
        cancel_signature(lib);
    queue_event(lib, EV_TIMEOUT, 1, lib->pointCount, 0, 0, 0);
}

static void check_connected(Lib *lib)
{
    PadInfo pads[MAX_PADS];
    int n, i;
    if (lib->openIndex < 0 || lib->disconnected)
        return;
    n = read_devices(pads, MAX_PADS);
    for (i = 0; i < n; i++)
        if (strcmp(pads[i].serial, lib->dev.serial) == 0)
            return;
    lib->disconnected = 1;
    lib->capturing = 0;
    lib->timerOn = 0;
    log_line(lib, "Disconnected");
    queue_event(lib, EV_DEVICE_DISCONNECTED, 1, lib->openIndex, 0, 0, 0);
}

/*
 * Each event is handed to the callback on a thread of its own that ends right after it: a thread
 * that has called into the host's runtime and lives on would keep some hosts from exiting.
 */
static void *deliver(void *argument)
{
    Event *event = argument;
    t_isDeliveryThread = 1;
    event->callback(event->id, event->data, event->count * (int)sizeof(int), event->custom);
    return NULL;
}

static void *driver_thread(void *unused)
{
    long long lastCheck = 0;
    (void)unused;
    pthread_mutex_lock(&g_lock);
    for (;;) {
        long long now = now_ms();
        Lib *lib;
        if (now - lastCheck >= 100) {
            lastCheck = now;
            for (lib = g_libs; lib; lib = lib->next) {
                check_timer(lib, now);
                check_connected(lib);
            }
        }
        if (g_events) {
            Event *event = g_events;
            g_events = event->next;
            if (!g_events)
                g_eventsTail = NULL;
            if (event->lib->callback) {
                pthread_t delivery;
                event->callback = event->lib->callback;
                event->custom = event->lib->custom;
                g_delivering = event->lib;
                pthread_mutex_unlock(&g_lock);
                if (pthread_create(&delivery, NULL, deliver, event) == 0)
                    pthread_join(delivery, NULL);
                pthread_mutex_lock(&g_lock);
                g_delivering = NULL;
                pthread_cond_broadcast(&g_cond);
            }
            free(event);
        } else {
            struct timespec until;
            clock_gettime(CLOCK_REALTIME, &until);
            until.tv_nsec += 50 * 1000000;
            if (until.tv_nsec >= 1000000000) {
                until.tv_sec++;
                until.tv_nsec -= 1000000000;
            }
            pthread_cond_timedwait(&g_cond, &g_lock, &until);
        }
    }
    return NULL;
}

/* ---------------------------------------------------------------- library object */

void *STPadLib_Create(CallbackPtr callback, void *custom)
{
    Lib *lib = calloc(1, sizeof *lib);
    lib->callback = callback;
    lib->custom = custom;
    lib->useHid = 1;
    lib->openIndex = -1;
    lib->fontSize = 20;
    lib->penWidth = 2;
    lib->pressedHotspot = -1;
    pthread_mutex_lock(&g_lock);
    lib->next = g_libs;
    g_libs = lib;
    if (!g_threadStarted) {
        pthread_create(&g_thread, NULL, driver_thread, NULL);
        pthread_detach(g_thread);
        g_threadStarted = 1;
    }
    pthread_mutex_unlock(&g_lock);
    return lib;
}

void STPadLib_Destroy(Lib *lib)
{
    Lib **link;
    Event **event;
    pthread_mutex_lock(&g_lock);
    for (link = &g_libs; *link; link = &(*link)->next)
        if (*link == lib) {
            *link = lib->next;
            break;
        }
    for (event = &g_events; *event;) {
        if ((*event)->lib == lib) {
            Event *gone = *event;
            *event = gone->next;
            free(gone);
        } else {
            event = &(*event)->next;
        }
    }
    g_eventsTail = NULL;
    for (Event *last = g_events; last; last = last->next)
        g_eventsTail = last;
    lib->callback = NULL;
    while (g_delivering == lib && !t_isDeliveryThread)
        pthread_cond_wait(&g_cond, &g_lock);
    if (lib->ctrl && lib->ctrl->lib == lib)
        lib->ctrl->lib = NULL;
    pthread_mutex_unlock(&g_lock);
    free(lib->points);
    free(lib);
}

void STPadLib_SetCtrl(Lib *lib, Ctrl *ctrl)
{
    pthread_mutex_lock(&g_lock);
    lib->ctrl = ctrl;
    pthread_mutex_unlock(&g_lock);
}

int STPadLib_GetErrorText(int code, char *buffer, int size)
{
    const char *text;
    switch (code) {
    case STPAD_ERR_INDEX: text = "The device index is out of range."; break;
    case STPAD_ERR_NOT_OPEN: text = "No device is open."; break;
    case STPAD_ERR_ALREADY_OPEN: text = "A device is already open."; break;
    case STPAD_ERR_DISCONNECTED: text = "The device has been disconnected."; break;
    case STPAD_ERR_FILE: text = "The file could not be read."; break;
    case STPAD_ERR_PARAMETER: text = "A parameter is invalid."; break;
    case STPAD_ERR_NOT_SUPPORTED: text = "The function is not supported by this pad."; break;
    case STPAD_ERR_NO_SIGNATURE: text = "No signature has been captured."; break;
    case STPAD_ERR_NOT_CAPTURING: text = "No signature capture is running."; break;
    case STPAD_ERR_BUFFER: text = "The buffer is too small."; break;
    case STPAD_ERR_NO_LIBRARY: text = "The library object could not be created."; break;
    default: text = "Unknown error."; break;
    }
    return copy_out(text, buffer, size);
}

/* every entry below runs under g_lock; these helpers expect it held */
#define ENTER pthread_mutex_lock(&g_lock)
#define LEAVE(value) do { int result_ = (value); pthread_mutex_unlock(&g_lock); return result_; } while (0)

static int need_open(Lib *lib)
{
    if (lib->openIndex < 0)
        return STPAD_ERR_NOT_OPEN;
    if (lib->disconnected)
        return STPAD_ERR_DISCONNECTED;
    return 0;
}

static int not_supported(Lib *lib)
{
    int ret;
    ENTER;
    ret = need_open(lib);
    LEAVE(ret < 0 ? ret : STPAD_ERR_NOT_SUPPORTED);
}

static void enumerate(Lib *lib)
{
    PadInfo pads[MAX_PADS];
    int n = read_devices(pads, MAX_PADS), i;
    lib->count = 0;
    for (i = 0; i < n; i++)
        if (pads[i].port == 0 ? lib->useHid : lib->useSerial)
            lib->list[lib->count++] = pads[i];
    lib->enumerated = 1;
}

static PadInfo *pad_at(Lib *lib, int index)
{
    if (!lib->enumerated)
        enumerate(lib);
    return index >= 0 && index < lib->count ? &lib->list[index] : NULL;
}

/* ---------------------------------------------------------------- control settings */

void STPadLib_SetAppName(Lib *lib, const char *name)
{
    ENTER;
    snprintf(lib->appName, sizeof lib->appName, "%s", name ? name : "");
    pthread_mutex_unlock(&g_lock);
}

int STPadLib_GetAppName(Lib *lib, char *buffer, int size)
{
    ENTER;
    LEAVE(copy_out(lib->appName, buffer, size));
}

int STPadLib_GetVersion(char *buffer, int size)
{
    return copy_out("1.0.0 stand-in", buffer, size);
}

void STPadLib_SetLogDirectory(Lib *lib, const char *path)
{
    ENTER;
    snprintf(lib->logDirectory, sizeof lib->logDirectory, "%s", path ? path : "");
    pthread_mutex_unlock(&g_lock);
}

void STPadLib_SetLedDefaultFlag(Lib *lib, int flag) { ENTER; lib->ledDefault = flag; pthread_mutex_unlock(&g_lock); }
int STPadLib_GetLedDefaultFlag(Lib *lib) { ENTER; LEAVE(lib->ledDefault); }
void STPadLib_SetScrollSpeed(Lib *lib, int speed) { ENTER; lib->scrollSpeed = speed; pthread_mutex_unlock(&g_lock); }
int STPadLib_GetScrollSpeed(Lib *lib) { ENTER; LEAVE(lib->scrollSpeed); }
void STPadLib_SetRotation(Lib *lib, int rotation) { ENTER; lib->rotation = rotation; pthread_mutex_unlock(&g_lock); }
int STPadLib_GetRotation(Lib *lib) { ENTER; LEAVE(lib->rotation); }

/* ---------------------------------------------------------------- devices */

int STPadLib_DeviceSetComPort(Lib *lib, const char *portList)
{
    char copy[256], *token, *rest;
    int hid = 0, serial = 0;
    snprintf(copy, sizeof copy, "%s", portList ? portList : "");
    for (token = strtok_r(copy, ";", &rest); token; token = strtok_r(NULL, ";", &rest)) {
        if (strcmp(token, "HID") == 0)
            hid = 1;
        else if (strcmp(token, "all") == 0)
            serial = 1;
        else
            return STPAD_ERR_PARAMETER;
    }
    ENTER;
    lib->useHid = hid;
    lib->useSerial = serial;
    lib->enumerated = 0;
    LEAVE(0);
}

int STPadLib_DeviceGetCount(Lib *lib)
{
    ENTER;
    enumerate(lib);
    LEAVE(lib->count);
}

int STPadLib_DeviceGetInfo(Lib *lib, int index, char *serial, int size, int *type)
{
    PadInfo *pad;
    ENTER;
    if (!(pad = pad_at(lib, index)))
        LEAVE(STPAD_ERR_INDEX);
    *type = pad->type;
    LEAVE(copy_out(pad->serial, serial, size));
}

int STPadLib_DeviceGetVersion(Lib *lib, int index, char *version, int size)
{
    PadInfo *pad;
    ENTER;
    if (!(pad = pad_at(lib, index)))
        LEAVE(STPAD_ERR_INDEX);
    LEAVE(copy_out(pad->version, version, size));
}

int STPadLib_DeviceGetComPort(Lib *lib, int index)
{
    PadInfo *pad;
    ENTER;
    LEAVE((pad = pad_at(lib, index)) ? pad->port : STPAD_ERR_INDEX);
}

/* 0 = USB (HID), 1 = serial port */
int STPadLib_DeviceGetConnectionType(Lib *lib, int index)
{
    PadInfo *pad;
    ENTER;
    LEAVE((pad = pad_at(lib, index)) ? pad->port != 0 : STPAD_ERR_INDEX);
}

int STPadLib_DeviceGetIPAddress(Lib *lib, int index, char *address, int size)
{
    (void)address;
    (void)size;
    ENTER;
    LEAVE(pad_at(lib, index) ? STPAD_ERR_NOT_SUPPORTED : STPAD_ERR_INDEX);
}

int STPadLib_DeviceGetCapabilities(Lib *lib, int index)
{
    PadInfo *pad;
    ENTER;
    LEAVE((pad = pad_at(lib, index)) ? capabilities(pad->type) : STPAD_ERR_INDEX);
}

static int open_device(Lib *lib, int index, int erase)
{
    PadInfo *pad;
    if (lib->openIndex >= 0)
        return STPAD_ERR_ALREADY_OPEN;
    if (!(pad = pad_at(lib, index)))
        return STPAD_ERR_INDEX;
    lib->dev = *pad;
    lib->openIndex = index;
    lib->disconnected = 0;
    lib->target = 0;
    memset(lib->reserved, 0, sizeof lib->reserved);
    lib->hotspotCount = 0;
    lib->signWidth = lib->signHeight = 0;
    lib->pointCount = 0;
    lib->capturing = 0;
    log_line(lib, "DeviceOpen %d%s", index, erase ? " erase" : "");
    return 0;
}

static int close_device(Lib *lib, int index)
{
    if (lib->openIndex < 0 || lib->openIndex != index)
        return STPAD_ERR_NOT_OPEN;
    log_line(lib, "DeviceClose %d", index);
    lib->openIndex = -1;
    lib->capturing = 0;
    lib->timerOn = 0;
    return 0;
}

int STPadLib_DeviceOpen(Lib *lib, int index, int erase) { ENTER; LEAVE(open_device(lib, index, erase)); }
int STPadLib_DeviceClose(Lib *lib, int index) { ENTER; LEAVE(close_device(lib, index)); }

int STPadLib_DeviceSetLed(Lib *lib, int color)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    log_line(lib, "DeviceSetLed %d", color);
    LEAVE(0);
}

int STPadLib_DeviceStartService(Lib *lib, int type) { (void)type; return not_supported(lib); }
int STPadLib_DeviceGetNFCMode(Lib *lib, int index) { (void)index; return not_supported(lib); }
int STPadLib_DeviceSetNFCMode(Lib *lib, int mode, int index) { (void)mode; (void)index; return not_supported(lib); }
int STPadLib_DeviceDisableFeature(Lib *lib, const char *feature) { (void)feature; return not_supported(lib); }

int STPadLib_DeviceSetPassword(Lib *lib, const char *key, const char *current, const char *next)
{
    (void)key;
    (void)current;
    (void)next;
    return not_supported(lib);
}

/* ---------------------------------------------------------------- display */

int STPadLib_DisplayGetWidth(Lib *lib)
{
    int width, height, ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    display_size(lib->dev.type, &width, &height);
    LEAVE(width);
}

int STPadLib_DisplayGetHeight(Lib *lib)
{
    int width, height, ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    display_size(lib->dev.type, &width, &height);
    LEAVE(height);
}

/* every target of a stand-in pad, the stores included, has the display's size */
int STPadLib_DisplayGetTargetWidth(Lib *lib) { return STPadLib_DisplayGetWidth(lib); }
int STPadLib_DisplayGetTargetHeight(Lib *lib) { return STPadLib_DisplayGetHeight(lib); }

static int is_reserved(Lib *lib, int id)
{
    return id >= FIRST_STORE && id < FIRST_STORE + MAX_STORES && lib->reserved[id - FIRST_STORE];
}

int STPadLib_DisplaySetTarget(Lib *lib, int target)
{
    int ret, i, stores;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (target == -1 || target == -2) {
        stores = store_count(lib->dev.type);
        lib->target = 1; /* no free store: the background buffer */
        for (i = 0; i < stores; i++)
            if (!lib->reserved[i]) {
                lib->reserved[i] = 1;
                lib->target = FIRST_STORE + i;
                break;
            }
    } else if (target == 0 || target == 1 || target == 2 || is_reserved(lib, target)) {
        lib->target = target;
    } else if (target == 1000) {
        LEAVE(STPAD_ERR_NOT_SUPPORTED);
    } else {
        LEAVE(STPAD_ERR_PARAMETER);
    }
    log_line(lib, "DisplaySetTarget %d -> %d", target, lib->target);
    LEAVE(lib->target);
}

int STPadLib_DisplayErase(Lib *lib)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    log_line(lib, "DisplayErase %d", lib->target);
    LEAVE(0);
}

int STPadLib_DisplayEraseRect(Lib *lib, int left, int top, int width, int height)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (width <= 0 || height <= 0)
        LEAVE(STPAD_ERR_PARAMETER);
    log_line(lib, "DisplayEraseRect %d %d %d %d %d", lib->target, left, top, width, height);
    LEAVE(0);
}

int STPadLib_DisplaySetFont(Lib *lib, const char *name, int size, int style)
{
    (void)name;
    (void)style;
    if (size <= 0)
        return STPAD_ERR_PARAMETER;
    ENTER;
    lib->fontSize = size;
    LEAVE(0);
}

int STPadLib_DisplaySetFontColor(Lib *lib, unsigned color) { ENTER; lib->fontColor = color; LEAVE(0); }

/* returns the x position right after the text: the stand-in's font is fontSize/2 wide a char */
int STPadLib_DisplaySetText(Lib *lib, int x, int y, int alignment, const char *text)
{
    int ret, width;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    width = (int)strlen(text ? text : "") * lib->fontSize / 2;
    log_line(lib, "DisplaySetText %d %d %d %d \"%s\"", lib->target, x, y, alignment, text ? text : "");
    LEAVE(alignment % 3 == 1 ? x + width / 2 : alignment % 3 == 2 ? x : x + width);
}

/* returns the font size used: shrunk until the text fits the rectangle's width */
int STPadLib_DisplaySetTextInRect(Lib *lib, int left, int top, int width, int height, int alignment,
                                  const char *text, int options)
{
    int ret, size, length = (int)strlen(text ? text : "");
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (width <= 0 || height <= 0)
        LEAVE(STPAD_ERR_PARAMETER);
    size = lib->fontSize;
    if (!(options & 1))
        while (size > 1 && (length * size / 2 > width || size > height))
            size--;
    log_line(lib, "DisplaySetTextInRect %d %d %d %d %d %d \"%s\"", lib->target, left, top, width, height,
             alignment, text ? text : "");
    LEAVE(size);
}

int STPadLib_DisplaySetImage(Lib *lib, int x, int y, const unsigned *pixels, int width, int height)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (!pixels || width <= 0 || height <= 0)
        LEAVE(STPAD_ERR_PARAMETER);
    log_line(lib, "DisplaySetImage %d %d %d %dx%d", lib->target, x, y, width, height);
    LEAVE(0);
}

int STPadLib_DisplaySetImageFromFile(Lib *lib, int x, int y, const char *path)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (!readable(path))
        LEAVE(STPAD_ERR_FILE);
    log_line(lib, "DisplaySetImageFromFile %d %d %d \"%s\"", lib->target, x, y, path);
    LEAVE(0);
}

int STPadLib_DisplaySetImageFromStore(Lib *lib, int storeId)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (!is_reserved(lib, storeId))
        LEAVE(STPAD_ERR_PARAMETER);
    log_line(lib, "DisplaySetImageFromStore %d -> %d", storeId, lib->target);
    LEAVE(0);
}

int STPadLib_DisplaySetOverlayRect(Lib *lib, int left, int top, int width, int height)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    log_line(lib, "DisplaySetOverlayRect %d %d %d %d", left, top, width, height);
    LEAVE(0);
}

int STPadLib_DisplaySetScrollPos(Lib *lib, int x, int y)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (x < 0 || y < 0)
        LEAVE(STPAD_ERR_PARAMETER);
    lib->scrollX = x;
    lib->scrollY = y;
    log_line(lib, "DisplaySetScrollPos %d %d", x, y);
    queue_event(lib, EV_SCROLL_POS_CHANGED, 2, x, y, 0, 0);
    LEAVE(0);
}

int STPadLib_DisplayGetScrollPos(Lib *lib, int *x, int *y)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    *x = lib->scrollX;
    *y = lib->scrollY;
    LEAVE(0);
}

/* the standby id is an FNV-1a hash of what the standby image was set from */
int STPadLib_DisplayGetStandbyId(Lib *lib, char *id, int size)
{
    unsigned hash = 2166136261u;
    char text[16] = "";
    int ret;
    const char *p;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (lib->standby[0]) {
        for (p = lib->standby; *p; p++)
            hash = (hash ^ (unsigned char)*p) * 16777619u;
        snprintf(text, sizeof text, "%08X", hash);
    }
    LEAVE(copy_out(text, id, size));
}

int STPadLib_DisplaySetStandbyImage(Lib *lib, const unsigned *pixels, int width, int height)
{
    int ret, displayWidth, displayHeight, i;
    unsigned sum = 0;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (!pixels) {
        lib->standby[0] = 0;
        log_line(lib, "DisplaySetStandbyImage none");
        LEAVE(0);
    }
    display_size(lib->dev.type, &displayWidth, &displayHeight);
    if (width <= 0 || height <= 0 || width > displayWidth || height > displayHeight)
        LEAVE(STPAD_ERR_PARAMETER);
    for (i = 0; i < width * height; i++)
        sum = sum * 31 + pixels[i];
    snprintf(lib->standby, sizeof lib->standby, "image %dx%d %08X", width, height, sum);
    log_line(lib, "DisplaySetStandbyImage %dx%d", width, height);
    LEAVE(0);
}

int STPadLib_DisplaySetStandbyImageFromFile(Lib *lib, const char *path)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (!readable(path))
        LEAVE(STPAD_ERR_FILE);
    snprintf(lib->standby, sizeof lib->standby, "file %s", path);
    log_line(lib, "DisplaySetStandbyImageFromFile \"%s\"", path);
    LEAVE(0);
}

/* parses "a;b;c" into numbers; returns the count or -1 when a token is not a number */
static int parse_list(const char *list, long *values, int max)
{
    char copy[1024], *token, *rest, *end;
    int n = 0;
    snprintf(copy, sizeof copy, "%s", list ? list : "");
    for (token = strtok_r(copy, ";", &rest); token; token = strtok_r(NULL, ";", &rest)) {
        if (n == max)
            return -1;
        values[n] = strtol(token, &end, 10);
        if (end == token || *end)
            return -1;
        n++;
    }
    return n;
}

/* a slide is a reserved store, negated for a slide shown at the beginning, or 0 after the end slides */
static int check_slides(Lib *lib, const char *list)
{
    long ids[128];
    int n = parse_list(list, ids, 128), i;
    if (n < 0)
        return STPAD_ERR_PARAMETER;
    for (i = 0; i < n; i++)
        if (ids[i] != 0 && !is_reserved(lib, (int)labs(ids[i])))
            return STPAD_ERR_PARAMETER;
    return n;
}

int STPadLib_DisplayConfigSlideShow(Lib *lib, const char *slideList, int duration)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (duration < 0 || (ret = check_slides(lib, slideList)) < 0)
        LEAVE(STPAD_ERR_PARAMETER);
    snprintf(lib->slideList, sizeof lib->slideList, "%s", slideList ? slideList : "");
    snprintf(lib->slideDurations, sizeof lib->slideDurations, "%d", duration);
    log_line(lib, "DisplayConfigSlideShow \"%s\" %d", lib->slideList, duration);
    LEAVE(ret);
}

int STPadLib_DisplayConfigSlideShowEx(Lib *lib, const char *slideList, const char *durationList)
{
    long durations[128];
    int ret, n, i;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    n = parse_list(durationList, durations, 128);
    if ((ret = check_slides(lib, slideList)) < 0 || n < 0 || n > ret)
        LEAVE(STPAD_ERR_PARAMETER);
    for (i = 0; i < n; i++)
        if (durations[i] <= 0)
            LEAVE(STPAD_ERR_PARAMETER);
    snprintf(lib->slideList, sizeof lib->slideList, "%s", slideList ? slideList : "");
    snprintf(lib->slideDurations, sizeof lib->slideDurations, "%s", durationList ? durationList : "");
    log_line(lib, "DisplayConfigSlideShowEx \"%s\" \"%s\"", lib->slideList, lib->slideDurations);
    LEAVE(ret);
}

int STPadLib_DisplaySaveImageAsStream(Lib *lib, unsigned *pixels, int *width, int *height, int options)
{
    (void)pixels;
    (void)width;
    (void)height;
    (void)options;
    return not_supported(lib);
}

int STPadLib_DisplayConfigPen(Lib *lib, int width, unsigned color)
{
    if (width <= 0)
        return STPAD_ERR_PARAMETER;
    ENTER;
    lib->penWidth = width;
    lib->penColor = color;
    LEAVE(0);
}

int STPadLib_DisplaySetBacklight(Lib *lib, int mode)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (!(capabilities(lib->dev.type) & 2))
        LEAVE(STPAD_ERR_NOT_SUPPORTED);
    log_line(lib, "DisplaySetBacklight %d", mode);
    LEAVE(0);
}

int STPadLib_DisplaySetPDF(Lib *lib, int x, int y, int page, double scale, int options)
{
    (void)x; (void)y; (void)page; (void)scale; (void)options;
    return not_supported(lib);
}

/* ---------------------------------------------------------------- PDF */

int STPadLib_PDFLoad(Lib *lib, const char *path, const unsigned char *data, int length, const char *password)
{
    (void)path; (void)data; (void)length; (void)password;
    return not_supported(lib);
}

int STPadLib_PDFGetPageCount(Lib *lib) { return not_supported(lib); }

int STPadLib_PDFGetSize(Lib *lib, int page, int unit, int height, double *size)
{
    (void)page; (void)unit; (void)height; (void)size;
    return not_supported(lib);
}

int STPadLib_PDFSelectRect(Lib *lib, int page, double left, double top, double width, double height, int unit)
{
    (void)page; (void)left; (void)top; (void)width; (void)height; (void)unit;
    return not_supported(lib);
}

/* ---------------------------------------------------------------- sensor */

int STPadLib_SensorGetSampleRateMode(Lib *lib)
{
    int ret;
    ENTER;
    LEAVE((ret = need_open(lib)) < 0 ? ret : lib->sampleRate);
}

int STPadLib_SensorSetSampleRateMode(Lib *lib, int mode)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (mode < 0 || mode > 3)
        LEAVE(STPAD_ERR_PARAMETER);
    lib->sampleRate = mode;
    log_line(lib, "SensorSetSampleRateMode %d", mode);
    LEAVE(0);
}

int STPadLib_SensorStartTimer(Lib *lib, int waitBeforeAction, int waitAfterAction, int options)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (waitBeforeAction < 0 || waitAfterAction < 0 || options < 0 || options > 2)
        LEAVE(STPAD_ERR_PARAMETER);
    lib->timerOn = 1;
    lib->timerBefore = waitBeforeAction;
    lib->timerAfter = waitAfterAction;
    lib->timerOption = options;
    lib->timerActivity = 0;
    lib->timerStart = now_ms();
    LEAVE(0);
}

int STPadLib_SensorStopTimer(Lib *lib)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    lib->timerOn = 0;
    LEAVE(0);
}

int STPadLib_SensorSetScrollArea(Lib *lib, int left, int top, int width, int height)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    log_line(lib, "SensorSetScrollArea %d %d %d %d", left, top, width, height);
    LEAVE(0);
}

int STPadLib_SensorSetPenScrollingEnabled(Lib *lib, int enable)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (!(capabilities(lib->dev.type) & 0x10))
        LEAVE(STPAD_ERR_NOT_SUPPORTED);
    log_line(lib, "SensorSetPenScrollingEnabled %d", enable);
    LEAVE(0);
}

int STPadLib_SensorSetSignRect(Lib *lib, int left, int top, int width, int height)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (width <= 0 || height <= 0)
        LEAVE(STPAD_ERR_PARAMETER);
    lib->signLeft = left;
    lib->signTop = top;
    lib->signWidth = width;
    lib->signHeight = height;
    log_line(lib, "SensorSetSignRect %d %d %d %d", left, top, width, height);
    LEAVE(0);
}

int STPadLib_SensorClearSignRect(Lib *lib)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    lib->signWidth = lib->signHeight = 0;
    log_line(lib, "SensorClearSignRect");
    LEAVE(0);
}

/* scroll is -1 for a plain hotspot, else the ScrollOption of a scroll hotspot */
int STPadLib_SensorAddHotSpot(Lib *lib, int left, int top, int width, int height, int scroll)
{
    HotSpot *spot;
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (width <= 0 || height <= 0 || scroll < -1 || scroll > 4 || lib->hotspotCount == MAX_HOTSPOTS)
        LEAVE(STPAD_ERR_PARAMETER);
    spot = &lib->hotspots[lib->hotspotCount];
    spot->left = left;
    spot->top = top;
    spot->width = width;
    spot->height = height;
    spot->mode = 1;
    spot->scroll = scroll;
    log_line(lib, "SensorAddHotSpot %d %d %d %d %d -> %d", left, top, width, height, scroll, lib->hotspotCount);
    LEAVE(lib->hotspotCount++);
}

int STPadLib_SensorClearHotSpots(Lib *lib)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    lib->hotspotCount = 0;
    lib->pressedHotspot = -1;
    log_line(lib, "SensorClearHotSpots");
    LEAVE(0);
}

int STPadLib_SensorSetHotspotMode(Lib *lib, int mode, int id)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (id < 0 || id >= lib->hotspotCount || mode < 0 || mode > 2)
        LEAVE(STPAD_ERR_PARAMETER);
    lib->hotspots[id].mode = mode;
    log_line(lib, "SensorSetHotspotMode %d %d", mode, id);
    LEAVE(0);
}

/* ---------------------------------------------------------------- signature */

static void cancel_signature(Lib *lib)
{
    lib->capturing = 0;
    lib->pointCount = 0;
    if (lib->ctrl)
        lib->ctrl->shownFrom = 0;
}

int STPadLib_SignatureSetSecureMode(Lib *lib, int enable) { (void)enable; return not_supported(lib); }

int STPadLib_SignatureStart(Lib *lib)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    cancel_signature(lib);
    lib->capturing = 1;
    lib->captureStart = now_ms();
    log_line(lib, "SignatureStart");
    LEAVE(0);
}

int STPadLib_SignatureRetry(Lib *lib)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0)
        LEAVE(ret);
    if (!lib->capturing)
        LEAVE(STPAD_ERR_NOT_CAPTURING);
    cancel_signature(lib);
    lib->capturing = 1;
    lib->captureStart = now_ms();
    log_line(lib, "SignatureRetry");
    LEAVE(0);
}

/* stop and confirm both end the capture, keep the points and return their count */
static int finish_signature(Lib *lib, const char *call)
{
    int ret;
    if ((ret = need_open(lib)) < 0)
        return ret;
    if (!lib->capturing)
        return STPAD_ERR_NOT_CAPTURING;
    lib->capturing = 0;
    log_line(lib, "%s %d", call, lib->pointCount);
    return lib->pointCount;
}

int STPadLib_SignatureStop(Lib *lib) { ENTER; LEAVE(finish_signature(lib, "SignatureStop")); }
int STPadLib_SignatureConfirm(Lib *lib) { ENTER; LEAVE(finish_signature(lib, "SignatureConfirm")); }

static int signature_cancel(Lib *lib, int erase)
{
    int ret;
    if ((ret = need_open(lib)) < 0)
        return ret;
    cancel_signature(lib);
    log_line(lib, "SignatureCancel %d", erase);
    return 0;
}

int STPadLib_SignatureCancel(Lib *lib, int erase) { ENTER; LEAVE(signature_cancel(lib, erase)); }
int STPadLib_SignatureGetState(Lib *lib) { ENTER; LEAVE(lib->capturing); }

/* the stand-in's sensor has the display's resolution */
int STPadLib_SignatureScaleToDisplay(Lib *lib, int sensorValue)
{
    int ret;
    ENTER;
    LEAVE((ret = need_open(lib)) < 0 ? ret : sensorValue);
}

static int bounds(Lib *lib, int *left, int *top, int *right, int *bottom)
{
    int i;
    if (lib->pointCount == 0)
        return STPAD_ERR_NO_SIGNATURE;
    *left = *right = lib->points[0].x;
    *top = *bottom = lib->points[0].y;
    for (i = 1; i < lib->pointCount; i++) {
        PenPoint *p = &lib->points[i];
        if (p->x < *left) *left = p->x;
        if (p->x > *right) *right = p->x;
        if (p->y < *top) *top = p->y;
        if (p->y > *bottom) *bottom = p->y;
    }
    return 0;
}

/* option 1 (SignRectRelative) gives the bounds relative to the signature rectangle */
int STPadLib_SignatureGetBounds(Lib *lib, int *left, int *top, int *right, int *bottom, int option)
{
    int ret;
    ENTER;
    if ((ret = need_open(lib)) < 0 || (ret = bounds(lib, left, top, right, bottom)) < 0)
        LEAVE(ret);
    if (option == 1 && lib->signWidth > 0) {
        *left -= lib->signLeft;
        *right -= lib->signLeft;
        *top -= lib->signTop;
        *bottom -= lib->signTop;
    }
    LEAVE(0);
}

static void stamp(unsigned *pixels, int width, int height, double cx, double cy, double radius, unsigned argb)
{
    int x, y;
    int x0 = (int)(cx - radius), x1 = (int)(cx + radius + 1), y0 = (int)(cy - radius), y1 = (int)(cy + radius + 1);
    for (y = y0 < 0 ? 0 : y0; y <= y1 && y < height; y++)
        for (x = x0 < 0 ? 0 : x0; x <= x1 && x < width; x++)
            if ((x + 0.5 - cx) * (x + 0.5 - cx) + (y + 0.5 - cy) * (y + 0.5 - cy) <= radius * radius + 0.5)
                pixels[y * width + x] = argb;
}

/*
 * Draws the captured strokes. With pixels NULL it only answers the image size in *width and
 * *height; else it draws into a *width x *height 32-bit ARGB buffer. A width or height of 0 or
 * less takes the size of the signature's area.
 */
int STPadLib_SignatureSaveAsStreamEx(Lib *lib, int resolution, int width, int height, int penWidth,
                                     unsigned penColor, int options, unsigned *pixels, int *outWidth,
                                     int *outHeight)
{
    int ret, left, top, right, bottom, sourceWidth, sourceHeight, i, steps, s, margin;
    double scale, offsetX, offsetY, radius;
    unsigned argb, back;
    (void)resolution;
    ENTER;
    if ((ret = need_open(lib)) < 0 || (ret = bounds(lib, &left, &top, &right, &bottom)) < 0)
        LEAVE(ret);
    if (penWidth <= 0)
        LEAVE(STPAD_ERR_PARAMETER);
    if (options & 0x08) { /* DontCrop: the whole display */
        display_size(lib->dev.type, &sourceWidth, &sourceHeight);
        left = top = 0;
    } else {
        margin = penWidth;
        left -= margin;
        top -= margin;
        sourceWidth = right - left + 1 + margin;
        sourceHeight = bottom - top + 1 + margin;
    }
    if (width <= 0 || height <= 0) {
        width = sourceWidth;
        height = sourceHeight;
    }
    if (!pixels) {
        *outWidth = width;
        *outHeight = height;
        LEAVE(0);
    }
    if (*outWidth != width || *outHeight != height)
        LEAVE(STPAD_ERR_BUFFER);
    scale = (double)width / sourceWidth < (double)height / sourceHeight ? (double)width / sourceWidth
                                                                        : (double)height / sourceHeight;
    offsetX = options & 0x10 ? 0 : options & 0x20 ? width - sourceWidth * scale : (width - sourceWidth * scale) / 2;
    offsetY = options & 0x40 ? 0 : options & 0x80 ? height - sourceHeight * scale : (height - sourceHeight * scale) / 2;
    back = options & 0x1000 ? 0x00FFFFFFu : 0xFFFFFFFFu;
    argb = 0xFF000000u | (penColor & 0xFF) << 16 | (penColor & 0xFF00) | (penColor >> 16 & 0xFF);
    radius = penWidth / 2.0;
    for (i = 0; i < width * height; i++)
        pixels[i] = back;
    for (i = 0; i < lib->pointCount; i++) {
        PenPoint *p = &lib->points[i], *q = i > 0 ? &lib->points[i - 1] : p;
        if (p->pressure == 0)
            continue;
        if (q->pressure == 0)
            q = p;
        steps = abs(p->x - q->x) > abs(p->y - q->y) ? abs(p->x - q->x) : abs(p->y - q->y);
        steps = (int)(steps * scale) + 1;
        for (s = 0; s <= steps; s++) {
            double x = q->x + (p->x - q->x) * (double)s / steps, y = q->y + (p->y - q->y) * (double)s / steps;
            stamp(pixels, width, height, offsetX + (x - left + 0.5) * scale, offsetY + (y - top + 0.5) * scale,
                  radius, argb);
        }
    }
    LEAVE(0);
}

int STPadLib_SignatureGetSignData(Lib *lib, unsigned char *data, int *length)
{
    (void)data;
    (void)length;
    return not_supported(lib);
}

int STPadLib_SignatureGetIsoData(Lib *lib, int options, const unsigned char *customData, int customLength,
                                 int customBlocks, unsigned char *data, int *length)
{
    (void)options; (void)customData; (void)customLength; (void)customBlocks; (void)data; (void)length;
    return not_supported(lib);
}

/* ---------------------------------------------------------------- RSA: not on a stand-in pad */

int STPadLib_RSAGenerateSigningCert(Lib *lib, int keyLength, int validity, const char *devicePassword)
{
    (void)keyLength; (void)validity; (void)devicePassword;
    return not_supported(lib);
}

int STPadLib_RSASetSigningCert(Lib *lib, const char *cert, const unsigned char *certData, int certLength,
                               const char *password, const char *devicePassword)
{
    (void)cert; (void)certData; (void)certLength; (void)password; (void)devicePassword;
    return not_supported(lib);
}

int STPadLib_RSASaveSigningCert(Lib *lib, int type, const char *path, unsigned char *data, int *length)
{
    (void)type; (void)path; (void)data; (void)length;
    return not_supported(lib);
}

int STPadLib_RSASetHash(Lib *lib, const unsigned char *data, int length, int algorithm, int options)
{
    (void)data; (void)length; (void)algorithm; (void)options;
    return not_supported(lib);
}

int STPadLib_RSACreateDisplayHash(Lib *lib, int algorithm, int source, unsigned char *hash, int *length)
{
    (void)algorithm; (void)source; (void)hash; (void)length;
    return not_supported(lib);
}

int STPadLib_RSACreateHashedImage(Lib *lib, const unsigned char *image, int imageLength, unsigned backColor,
                                  int modelType, unsigned *pixels, int *width, int *height)
{
    (void)image; (void)imageLength; (void)backColor; (void)modelType; (void)pixels; (void)width; (void)height;
    return not_supported(lib);
}

int STPadLib_RSASign(Lib *lib, int scheme, int hashValue, int options, unsigned char *signature, int *length)
{
    (void)scheme; (void)hashValue; (void)options; (void)signature; (void)length;
    return not_supported(lib);
}

int STPadLib_RSASetEncryptionCert(Lib *lib, const char *cert, const unsigned char *certData, int certLength,
                                  const char *devicePassword)
{
    (void)cert; (void)certData; (void)certLength; (void)devicePassword;
    return not_supported(lib);
}

int STPadLib_RSAGetEncryptionCertId(Lib *lib, char *id, int size)
{
    (void)id; (void)size;
    return not_supported(lib);
}

int STPadLib_RSAGetSignData(Lib *lib, int options, unsigned char *data, int *length)
{
    (void)options; (void)data; (void)length;
    return not_supported(lib);
}

int STPadLib_RSADecryptSignData(Lib *lib, const unsigned char *encrypted, int encryptedLength, const char *cert,
                                const unsigned char *certData, int certLength, const char *password,
                                int *extraData, unsigned char *data, int *length)
{
    (void)encrypted; (void)encryptedLength; (void)cert; (void)certData; (void)certLength; (void)password;
    (void)extraData; (void)data; (void)length;
    return not_supported(lib);
}

/* ---------------------------------------------------------------- pen input from a control */

static int inside(int x, int y, int left, int top, int width, int height)
{
    return x >= left && y >= top && x < left + width && y < top + height;
}

static int hotspot_at(Lib *lib, int x, int y)
{
    int i;
    for (i = 0; i < lib->hotspotCount; i++) {
        HotSpot *spot = &lib->hotspots[i];
        if (spot->mode != 0 && inside(x, y, spot->left, spot->top, spot->width, spot->height))
            return i;
    }
    return -1;
}

static void add_point(Lib *lib, int x, int y, int pressure)
{
    PenPoint *p;
    if (lib->pointCount == lib->pointCapacity) {
        lib->pointCapacity = lib->pointCapacity ? lib->pointCapacity * 2 : 256;
        lib->points = realloc(lib->points, lib->pointCapacity * sizeof *lib->points);
    }
    p = &lib->points[lib->pointCount++];
    p->x = x;
    p->y = y;
    p->pressure = pressure;
    p->time = (int)(now_ms() - lib->captureStart);
    queue_event(lib, EV_SIGNATURE_DATA, 4, x, y, pressure, p->time);
}

/* kind: 1 pen down, 2 pen moved, 0 pen up; x and y in display pixels */
static void pen(Lib *lib, int x, int y, int kind)
{
    if (need_open(lib) < 0)
        return;
    lib->timerActivity = 1;
    lib->timerLast = now_ms();
    if (kind == 1 && (lib->pressedHotspot = hotspot_at(lib, x, y)) >= 0)
        return;
    if (lib->pressedHotspot >= 0) {
        if (kind == 0) {
            HotSpot *spot = &lib->hotspots[lib->pressedHotspot];
            if (hotspot_at(lib, x, y) == lib->pressedHotspot) {
                if (spot->scroll < 0) {
                    queue_event(lib, EV_HOTSPOT_PRESSED, 1, lib->pressedHotspot, 0, 0, 0);
                } else {
                    int dx[] = {0, 0, SCROLL_STEP, -SCROLL_STEP, 0}, dy[] = {SCROLL_STEP, -SCROLL_STEP, 0, 0, 0};
                    lib->scrollX = lib->scrollX + dx[spot->scroll] < 0 ? 0 : lib->scrollX + dx[spot->scroll];
                    lib->scrollY = lib->scrollY + dy[spot->scroll] < 0 ? 0 : lib->scrollY + dy[spot->scroll];
                    queue_event(lib, EV_SCROLL_POS_CHANGED, 2, lib->scrollX, lib->scrollY, 0, 0);
                }
            }
            lib->pressedHotspot = -1;
        }
        return;
    }
    if (!lib->capturing)
        return;
    if (lib->signWidth > 0 && !inside(x, y, lib->signLeft, lib->signTop, lib->signWidth, lib->signHeight)) {
        if (lib->pointCount > 0 && lib->points[lib->pointCount - 1].pressure > 0)
            add_point(lib, lib->points[lib->pointCount - 1].x, lib->points[lib->pointCount - 1].y, 0);
        return;
    }
    add_point(lib, x, y, kind == 0 ? 0 : PEN_PRESSURE);
}

/* ---------------------------------------------------------------- the control's native half */

Ctrl *CSTPadCtrl_Create(CallbackPtr callback, void *custom)
{
    pthread_mutexattr_t attributes;
    Ctrl *ctrl = calloc(1, sizeof *ctrl);
    pthread_mutexattr_init(&attributes);
    pthread_mutexattr_settype(&attributes, PTHREAD_MUTEX_RECURSIVE);
    pthread_mutex_init(&ctrl->lock, &attributes);
    pthread_mutexattr_destroy(&attributes);
    ctrl->callback = callback;
    ctrl->custom = custom;
    ctrl->backColor = 0xFFFFFF;
    ctrl->rectColor = 0x808080;
    ctrl->penColor = 0x800000;
    ctrl->penWidth = 2;
    ctrl->mirror = 1;
    return ctrl;
}

void CSTPadCtrl_Destroy(Ctrl *ctrl)
{
    pthread_mutex_lock(&g_lock);
    if (ctrl->lib && ctrl->lib->ctrl == ctrl)
        ctrl->lib->ctrl = NULL;
    pthread_mutex_unlock(&g_lock);
    pthread_mutex_destroy(&ctrl->lock);
    free(ctrl);
}

void CSTPadCtrl_Lock(Ctrl *ctrl) { pthread_mutex_lock(&ctrl->lock); }
void CSTPadCtrl_Unlock(Ctrl *ctrl) { pthread_mutex_unlock(&ctrl->lock); }

void CSTPadCtrl_SetSTPadLib(Ctrl *ctrl, Lib *lib)
{
    pthread_mutex_lock(&ctrl->lock);
    ctrl->lib = lib;
    ctrl->shownFrom = 0;
    pthread_mutex_unlock(&ctrl->lock);
}

/* the control asks its owner for a library object when it has none */
static Lib *ctrl_lib(Ctrl *ctrl)
{
    if (!ctrl->lib && ctrl->callback)
        ctrl->callback(EV_CTRL_NEEDS_LIB, NULL, 0, ctrl->custom);
    return ctrl->lib;
}

void CSTPadCtrl_SetCtrlHandle(Ctrl *ctrl, void *handle) { ctrl->handle = handle; }

void CSTPadCtrl_WindowPosChanged(Ctrl *ctrl, int width, int height, int visible, int moved)
{
    (void)visible;
    (void)moved;
    ctrl->width = width;
    ctrl->height = height;
}

unsigned CSTPadCtrl_GetCtrlOption_BackColor(Ctrl *ctrl) { return ctrl->backColor; }
void CSTPadCtrl_SetCtrlOption_BackColor(Ctrl *ctrl, unsigned color) { ctrl->backColor = color; }
unsigned CSTPadCtrl_GetCtrlOption_RectColor(Ctrl *ctrl) { return ctrl->rectColor; }
void CSTPadCtrl_SetCtrlOption_RectColor(Ctrl *ctrl, unsigned color) { ctrl->rectColor = color; }
unsigned CSTPadCtrl_GetCtrlOption_PenColor(Ctrl *ctrl) { return ctrl->penColor; }
void CSTPadCtrl_SetCtrlOption_PenColor(Ctrl *ctrl, unsigned color) { ctrl->penColor = color; }
int CSTPadCtrl_GetCtrlOption_PenWidth(Ctrl *ctrl) { return ctrl->penWidth; }
void CSTPadCtrl_SetCtrlOption_PenWidth(Ctrl *ctrl, short width) { ctrl->penWidth = width; }
int CSTPadCtrl_GetCtrlOption_MirrorDisplay(Ctrl *ctrl) { return ctrl->mirror; }
void CSTPadCtrl_SetCtrlOption_MirrorDisplay(Ctrl *ctrl, short mode) { ctrl->mirror = mode; }

int CSTPadCtrl_SetHotspotMode(Ctrl *ctrl, int mode, int id)
{
    Lib *lib = ctrl_lib(ctrl);
    return lib ? STPadLib_SensorSetHotspotMode(lib, mode, id) : STPAD_ERR_NO_LIBRARY;
}

int CSTPadCtrl_DeviceOpen(Ctrl *ctrl, int index, unsigned eraseDisplay, int reserved)
{
    Lib *lib = ctrl_lib(ctrl);
    (void)reserved;
    return lib ? STPadLib_DeviceOpen(lib, index, eraseDisplay != 0) : STPAD_ERR_NO_LIBRARY;
}

int CSTPadCtrl_DeviceClose(Ctrl *ctrl, int index)
{
    Lib *lib = ctrl_lib(ctrl);
    return lib ? STPadLib_DeviceClose(lib, index) : STPAD_ERR_NO_LIBRARY;
}

int CSTPadCtrl_DisplayErase(Ctrl *ctrl)
{
    Lib *lib = ctrl_lib(ctrl);
    return lib ? STPadLib_DisplayErase(lib) : STPAD_ERR_NO_LIBRARY;
}

/* erases what the control shows; the captured points stay */
int CSTPadCtrl_Erase(Ctrl *ctrl)
{
    Lib *lib = ctrl_lib(ctrl);
    if (!lib)
        return STPAD_ERR_NO_LIBRARY;
    pthread_mutex_lock(&g_lock);
    ctrl->shownFrom = lib->pointCount;
    pthread_mutex_unlock(&g_lock);
    return 0;
}

int CSTPadCtrl_SignatureConfirm(Ctrl *ctrl)
{
    Lib *lib = ctrl_lib(ctrl);
    return lib ? STPadLib_SignatureConfirm(lib) : STPAD_ERR_NO_LIBRARY;
}

int CSTPadCtrl_SignatureCancel(Ctrl *ctrl, int erase)
{
    Lib *lib = ctrl_lib(ctrl);
    return lib ? STPadLib_SignatureCancel(lib, erase) : STPAD_ERR_NO_LIBRARY;
}

/* pen input from the control's mouse, in control pixels; kind as for pen() */
void CSTPadCtrl_PenEvent(Ctrl *ctrl, int x, int y, int kind)
{
    int width, height;
    Lib *lib = ctrl->lib;
    if (!lib || ctrl->width <= 0 || ctrl->height <= 0)
        return;
    pthread_mutex_lock(&g_lock);
    display_size(lib->dev.type, &width, &height);
    pen(lib, x * width / ctrl->width, y * height / ctrl->height, kind);
    pthread_mutex_unlock(&g_lock);
}

/*
 * Hands back the strokes the control mirrors, as (x, y, pressure) triples in control pixels;
 * pressure 0 ends a stroke. Returns the number of points, of which at most max are written.
 */
int CSTPadCtrl_GetStrokes(Ctrl *ctrl, int *points, int max)
{
    int width, height, i, n = 0;
    Lib *lib = ctrl->lib;
    if (!lib || ctrl->mirror == 0)
        return 0;
    pthread_mutex_lock(&g_lock);
    display_size(lib->dev.type, &width, &height);
    if (ctrl->shownFrom > lib->pointCount)
        ctrl->shownFrom = 0;
    for (i = ctrl->shownFrom; width > 0 && height > 0 && i < lib->pointCount; i++, n++)
        if (n < max) {
            points[3 * n] = lib->points[i].x * ctrl->width / width;
            points[3 * n + 1] = lib->points[i].y * ctrl->height / height;
            points[3 * n + 2] = lib->points[i].pressure;
        }
    pthread_mutex_unlock(&g_lock);
    return n;
}
