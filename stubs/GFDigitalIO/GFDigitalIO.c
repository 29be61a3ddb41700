/* Stand-in for the panel PC's digital I/O library GFDigitalIO.dll (a vendor DLL, not to be had): the
   four calls that 024_DRANETRA78 (DRANETRA_80) makes. The board's pins are the characters '0'/'1' of
   the file that the environment setting GFDIGITALIO names (pin n = character n), so the wiring outside
   can set inputs and see outputs; without the setting they are held in this process.
   Build: gcc -shared -fPIC -o out/CALROZO/GFDigitalIO.dll stubs/GFDigitalIO/GFDigitalIO.c */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define PINS 32
static char pins[PINS + 1] = "00000000000000000000000000000000";
static int board;

static void load(void)
{
    const char *f = getenv("GFDIGITALIO");
    FILE *d = f ? fopen(f, "r") : NULL;
    if (!d) return;
    size_t n = fread(pins, 1, PINS, d);
    fclose(d);
    for (; n < PINS; n++) pins[n] = '0';
}

static void save(void)
{
    const char *f = getenv("GFDIGITALIO");
    FILE *d = f ? fopen(f, "w") : NULL;
    if (!d) return;
    fwrite(pins, 1, PINS, d);
    fclose(d);
}

/* 0 on success; the handle stays NULL on failure. */
int DIOOpen(void **handle) { *handle = &board; return 0; }
int DIOClose(void **handle) { *handle = NULL; return 0; }

int DIOGetPin(void **handle, int pinNum, int *state)
{
    if (!handle || !*handle || pinNum < 0 || pinNum >= PINS) return -1;
    load();
    *state = pins[pinNum] == '1';
    return 0;
}

int DIOSetPin(void **handle, int pinNum, int state)
{
    if (!handle || !*handle || pinNum < 0 || pinNum >= PINS) return -1;
    load();
    pins[pinNum] = state ? '1' : '0';
    save();
    return 0;
}
