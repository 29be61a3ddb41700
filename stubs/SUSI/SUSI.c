/* Stand-in for the panel PC's board library SUSI.DLL (a vendor DLL, not to be had): the calls that
   056_DRANETRA83 makes, on a board held in this process with 8 LEDs and a display whose brightness
   runs from 0 to 255 in steps of 1. A soft or hard reset puts the board back to its start state;
   the machine itself is not reset. BOOL results: 1 true, 0 false.
   Build: gcc -shared -fPIC -o out/CALROZO/SUSI.DLL stubs/SUSI/SUSI.c */
#define LEDS 8

static int init, leds, screen = 1;
static unsigned char bright = 255;

int SusiDllInit(void) { init = 1; return 1; }
int SusiDllUnInit(void) { init = 0; return 1; }

/* -1 library not initialised, 1 LEDs present. */
int SusiLEDAvailable(void) { return init ? 1 : -1; }
int SusiLEDGetQuantity(int *quantity) { if (!init) return 0; *quantity = LEDS; return 1; }

int SusiLEDSetSingle(int index, int data)
{
    if (!init || index < 0 || index >= LEDS) return 0;
    leds = data ? (leds | 1 << index) : (leds & ~(1 << index));
    return 1;
}

int SusiLEDGetSingle(int index, int *data)
{
    if (!init || index < 0 || index >= LEDS) return 0;
    *data = (leds >> index) & 1;
    return 1;
}

int SusiLEDSetAll(int data) { if (!init) return 0; leds = data & ((1 << LEDS) - 1); return 1; }
int SusiLEDGetAll(int *data) { if (!init) return 0; *data = leds; return 1; }

int SusiVCAvailable(void) { return init; }

int SusiVCGetBrightRange(unsigned char *minimum, unsigned char *maximum, unsigned char *stepping)
{
    if (!init) return 0;
    *minimum = 0; *maximum = 255; *stepping = 1;
    return 1;
}

int SusiVCGetBright(unsigned char *brightness) { if (!init) return 0; *brightness = bright; return 1; }
int SusiVCSetBright(unsigned char brightness) { if (!init) return 0; bright = brightness; return 1; }
int SusiVCScreenOn(void) { if (!init) return 0; screen = 1; return 1; }
int SusiVCScreenOff(void) { if (!init) return 0; screen = 0; return 1; }

static int reset(void) { if (!init) return 0; leds = 0; screen = 1; bright = 255; return 1; }
int SusiCoreSoftReset(void) { return reset(); }
int SusiCoreHardReset(void) { return reset(); }
