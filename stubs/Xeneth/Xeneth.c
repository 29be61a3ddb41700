/* Stand-in for the native Xeneth camera SDK (Xeneth.dll), which is a device driver that cannot be
 * had here. It plays one infrared camera "cam://..." of 320x256 pixels that delivers 25 frames a
 * second while capturing, keeps its properties in a table and writes frames and settings to files.
 * Only the entry points that 078_TalnezoXeneth calls on the 064_CALLARO path are here.
 * While the environment variable XENETH_STARTFEHLER is set, the camera opens but refuses to start capturing.
 * Build: gcc -shared -fPIC -o libXeneth.so Xeneth.c (next to TalnezoXeneth.dll; Mono finds it by that name). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>
#include <time.h>
#include <unistd.h>

enum { E_OK = 0, E_NO_INIT = 10001, E_NOT_FOUND = 10006, E_NO_FRAME = 10008, E_SAVE_ERROR = 10009,
       E_MISMATCHED = 10010, E_INVALID_HANDLE = 10012 };
enum { FT_NATIVE = 0, FT_BGRA32 = 6 };
enum { XGF_BLOCKING = 1 };
#define W 320
#define H 256
#define PERIOD_MS 40
#define QUEUE 4
#define MAXPROP 64

static int offen, aufnahme, farbmodus;
static long long start_ms, geholt, letztes; /* frames fetched, number of the last fetched frame */
static struct { char name[64]; double wert; } props[MAXPROP];
static int nprops;

static long long jetzt_ms(void) {
    struct timespec t; clock_gettime(CLOCK_MONOTONIC, &t);
    return (long long)t.tv_sec * 1000 + t.tv_nsec / 1000000;
}
static int prop_index(const char *name, int anlegen) {
    for (int i = 0; i < nprops; i++) if (strcmp(props[i].name, name) == 0) return i;
    if (!anlegen || nprops == MAXPROP) return -1;
    snprintf(props[nprops].name, sizeof props[0].name, "%s", name);
    props[nprops].wert = 0;
    return nprops++;
}
static void prop_setzen(const char *name, double wert) { int i = prop_index(name, 1); if (i >= 0) props[i].wert = wert; }
static int gueltig(uint32_t h) { return offen && h == 1; }
/* Frames produced since StartCapture and not yet fetched; older ones than the queue holds are dropped. */
static uint32_t anstehend(void) {
    if (!aufnahme) return 0;
    long long erzeugt = (jetzt_ms() - start_ms) / PERIOD_MS;
    if (erzeugt - geholt > QUEUE) geholt = erzeugt - QUEUE;
    return (uint32_t)(erzeugt - geholt);
}
/* Gray value of pixel x,y in frame n: a gradient that moves one step a frame, brighter with a warmer sensor. */
static uint8_t pixel(long long n, int x, int y) {
    int i = prop_index("Temperature", 0);
    double t = i < 0 ? 0 : props[i].wert;
    return (uint8_t)((x + y / 2 + n * 4 + (int)t) & 0xFF);
}

uint32_t XC_OpenCamera(const char *name, void *callback, void *user) {
    if (name == NULL || strncmp(name, "cam://", 6) != 0 || offen) return 0;
    offen = 1; aufnahme = 0; farbmodus = 0; nprops = 0;
    prop_setzen("Temperature", 21.0); prop_setzen("IntegrationTime", 100.0); prop_setzen("Fan", 0);
    prop_setzen("_CAM_SER", 4711); prop_setzen("SensFrameRate", 1000 / PERIOD_MS);
    return 1;
}
uint32_t XC_CloseCamera(uint32_t h) { if (gueltig(h)) offen = aufnahme = 0; return 0; }
uint32_t XC_GetWidth(uint32_t h) { return gueltig(h) ? W : 0; }
uint32_t XC_GetHeight(uint32_t h) { return gueltig(h) ? H : 0; }
int XC_StartCapture(uint32_t h) {
    if (!gueltig(h)) return E_INVALID_HANDLE;
    if (getenv("XENETH_STARTFEHLER")) return E_NO_INIT;
    aufnahme = 1; start_ms = jetzt_ms(); geholt = 0;
    return E_OK;
}
int XC_StopCapture(uint32_t h) { if (!gueltig(h)) return E_INVALID_HANDLE; aufnahme = 0; return E_OK; }
uint32_t XC_GetFrameCount(uint32_t h) { return gueltig(h) ? anstehend() : 0; }
void XC_SetColourMode(uint32_t h, int mode) { if (gueltig(h)) farbmodus = mode; }

int XC_GetFrame(uint32_t h, uint32_t type, uint32_t flags, void *buffer, uint32_t size) {
    if (!gueltig(h)) return E_INVALID_HANDLE;
    if (!aufnahme) return E_NO_INIT;
    while (anstehend() == 0) {
        if (!(flags & XGF_BLOCKING)) return E_NO_FRAME;
        usleep(5000);
    }
    letztes = ++geholt;
    if (buffer == NULL) return E_OK; /* frame dropped */
    if (type == FT_BGRA32) {
        if (size < W * H * 4) return E_MISMATCHED;
        uint8_t *p = buffer;
        for (int y = 0; y < H; y++)
            for (int x = 0; x < W; x++, p += 4) { p[0] = p[1] = p[2] = pixel(letztes, x, y); p[3] = 0xFF; }
    } else {
        if (size < W * H * 2) return E_MISMATCHED;
        uint16_t *p = buffer;
        for (int y = 0; y < H; y++) for (int x = 0; x < W; x++) *p++ = (uint16_t)(pixel(letztes, x, y) << 8);
    }
    return E_OK;
}

int XC_GetPropertyValueF(uint32_t h, const char *name, double *wert) {
    if (!gueltig(h)) return E_INVALID_HANDLE;
    int i = prop_index(name, 0);
    if (i < 0) return E_NOT_FOUND;
    *wert = props[i].wert;
    return E_OK;
}
int XC_GetPropertyValueL(uint32_t h, const char *name, int64_t *wert) {
    double d; int r = XC_GetPropertyValueF(h, name, &d);
    if (r == E_OK) *wert = (int64_t)d;
    return r;
}
int XC_SetPropertyValueF(uint32_t h, const char *name, double wert, const char *unit) {
    if (!gueltig(h)) return E_INVALID_HANDLE;
    prop_setzen(name, wert);
    return E_OK;
}
int XC_SetPropertyValueL(uint32_t h, const char *name, int64_t wert, const char *unit) {
    return XC_SetPropertyValueF(h, name, (double)wert, unit);
}

static int lesbar(const char *datei) { FILE *f = fopen(datei, "rb"); if (f) fclose(f); return f != NULL; }
int XC_LoadCalibration(uint32_t h, const char *datei, int flags) {
    if (!gueltig(h)) return E_INVALID_HANDLE;
    return lesbar(datei) ? E_OK : E_NOT_FOUND;
}
int XC_LoadColourProfile(uint32_t h, const char *datei) {
    if (!gueltig(h)) return E_INVALID_HANDLE;
    return lesbar(datei) ? E_OK : E_NOT_FOUND;
}
/* Settings file: one "name=value" line per property. */
int XC_SaveSettings(uint32_t h, const char *datei) {
    if (!gueltig(h)) return E_INVALID_HANDLE;
    FILE *f = fopen(datei, "w");
    if (!f) return E_SAVE_ERROR;
    for (int i = 0; i < nprops; i++) fprintf(f, "%s=%.17g\n", props[i].name, props[i].wert);
    fclose(f);
    return E_OK;
}
int XC_LoadSettings(uint32_t h, const char *datei) {
    if (!gueltig(h)) return E_INVALID_HANDLE;
    FILE *f = fopen(datei, "r");
    if (!f) return E_NOT_FOUND;
    char zeile[160];
    while (fgets(zeile, sizeof zeile, f)) {
        char *gl = strchr(zeile, '=');
        if (!gl) continue;
        *gl = 0;
        prop_setzen(zeile, atof(gl + 1));
    }
    fclose(f);
    return E_OK;
}
/* Writes the last fetched frame as an 8-bit PGM picture. */
int XC_SaveData(uint32_t h, const char *datei, uint32_t flags) {
    if (!gueltig(h)) return E_INVALID_HANDLE;
    FILE *f = fopen(datei, "wb");
    if (!f) return E_SAVE_ERROR;
    fprintf(f, "P5\n%d %d\n255\n", W, H);
    for (int y = 0; y < H; y++) for (int x = 0; x < W; x++) fputc(pixel(letztes, x, y), f);
    fclose(f);
    return E_OK;
}
