/* Stand-in for the panel PC's temperature library GFTempApi.dll (a vendor DLL, not to be had): the
   calls that 024_DRANETRA78 (DRANETRA_80) makes. Sensor 1 is the file that the environment setting
   GFTEMPAPI names, holding the temperature in degrees Celsius as text; without it no sensor opens.
   Build: gcc -shared -fPIC -o out/CALROZO/GFTempApi.dll stubs/GFTempApi/GFTempApi.c */
#include <stdio.h>
#include <stdlib.h>

typedef struct { int unit; int format; union { float f32; double f64; short s16; } data; } GF_TEMPERATURE;

#define CELSIUS 1
#define FP_FLOAT32 5889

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
    if (!handle) return -1;
    rewind((FILE *)handle);
    if (fscanf((FILE *)handle, "%f", &c) != 1) return -1;
    t->unit = CELSIUS;
    t->format = FP_FLOAT32;
    t->data.f64 = 0;
    t->data.f32 = c;
    return 0;
}
