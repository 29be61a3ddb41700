/* Stand-in for the soft PLC's PLC32.DLL (a vendor DLL, not to be had): the three calls that
   112_DRANETRA7 makes, over the PLC's memory held in this process. Areas by type code:
   'M' 77 flags, 'E' 69 inputs, 'A' 65 outputs; data blocks 'D' 68 (S7) and 'B' 66 (S5), by number.
   Build: gcc -shared -fPIC -o out/CALROZO/PLC32.DLL stubs/PLC32/PLC32.c */
#include <stdlib.h>
#include <string.h>

#define BEREICH 65536
#define BAUSTEINE 1024

static unsigned char *speicher[256][BAUSTEINE];

/* The PLC's memory for a type code and block number; NULL for an unknown one. */
static unsigned char *bereich(int typ, int db)
{
    if (typ != 'M' && typ != 'E' && typ != 'A' && typ != 'D' && typ != 'B') return NULL;
    if (typ != 'D' && typ != 'B') db = 0;
    if (db < 0 || db >= BAUSTEINE) return NULL;
    if (!speicher[typ][db]) speicher[typ][db] = calloc(BEREICH, 1);
    return speicher[typ][db];
}

/* 5: an S7 soft PLC, whose data blocks the driver reaches with type 'D'. */
int DLLtyp(void) { return 5; }

/* Copies size bytes from byte address nr; returns the count, 0 for an invalid request. */
int ReadVals(int typ, int nr, int db, int size, unsigned char *vals)
{
    unsigned char *b = bereich(typ, db);
    if (!b || nr < 0 || size <= 0 || nr + size > BEREICH) return 0;
    memcpy(vals, b + nr, size);
    return size;
}

int WriteVals(int typ, int nr, int db, int size, unsigned char *vals)
{
    unsigned char *b = bereich(typ, db);
    if (!b || nr < 0 || size <= 0 || nr + size > BEREICH) return 0;
    memcpy(b + nr, vals, size);
    return size;
}
