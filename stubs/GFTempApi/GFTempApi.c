/* Stand-in for the panel PC's temperature library GFTempApi.dll (a vendor DLL, not to be had): the
   calls that 024_DRANETRA78 (DRANETRA_80) makes. Sensor 1 is the file that the environment setting
   GFTEMPAPI names, holding the temperature in degrees Celsius as text, or Q and the raw word of the
   fixed-point format Q8.7 (Q3264 is 25.5); without it no sensor opens.
   Build: gcc -shared -fPIC -o out/CALROZO/GFTempApi.dll stubs/GFTempApi/GFTempApi.c */
#include <stdio.h>
#include <stdlib.h>

typedef struct { int unit; int format; union { float f32; double f64; short s16; } data; } GF_TEMPERATURE;

#define CELSIUS 1
#define FP_FLOAT32 5889
#define FP_FIXED_Q8P7 17303296

int TempGetNumSensors(int *numSensors) { *numSensors = getenv("GFTEMPAPI") ? 1 : 0; return 0; }

/* The sensor's FILE as handle; NULL when there is none. */
void *TempOpenSensor(int numSensor)
{
    const char *f = getenv("GFTEMPAPI");
    return (numSensor == 1 && f) ? (void *)fopen(f, "r") : NULL;
}

int TempCloseSensor(void *handle) { return handle ? fclose((FILE *)handle) : -1; }

/* 0 with the temperature, -1 when the sensor gives no number. */
int TempGetCurrentTemperature(void *handle, GF_TEMPERATURE *t)
{
    float c;
    int q;
    if (!handle) return -1;
    rewind((FILE *)handle);
    t->unit = CELSIUS;
    if (fscanf((FILE *)handle, "Q%d", &q) == 1) {
        t->format = FP_FIXED_Q8P7;
        t->data.f64 = 0;
        t->data.s16 = (short)q;
        return 0;
    }
    rewind((FILE *)handle);
    if (fscanf((FILE *)handle, "%f", &c) != 1) return -1;
    t->format = FP_FLOAT32;
    t->data.f64 = 0;
    t->data.f32 = c;
    return 0;
}
