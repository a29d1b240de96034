/*
 * Writes the stand-in instrument's sample memory (a synthetic performance) into the folder given as
 * the first argument: Dump_C.bin (common), Dump_0.bin (part 1, AWM), Dump_1.bin (part 2, FM) and
 * Dump_2.bin (part 3, Drum), each a run of bulk blocks framed by a 0E and a 0F block.
 * Numbers of waveforms, arpeggios and effects are rows of the program's CSV files.
 */
#include <stdio.h>
#include <string.h>

static FILE *out;

static void block(int ah, int am, const unsigned char *data, int len)
{
    unsigned char b[512];
    int count = len + 4, sum = 0;
    unsigned char head[11] = {0xF0, 0x43, 0x00, 0x7F, 0x1C, (unsigned char)(count / 128), (unsigned char)(count % 128), 0x02, (unsigned char)ah, (unsigned char)am, 0x00};
    memcpy(b, head, 11);
    memcpy(b + 11, data, len);
    for (int i = 7; i < 7 + count; i++) sum += b[i];
    b[7 + count] = (unsigned char)((128 - sum % 128) % 128);
    b[8 + count] = 0xF7;
    fwrite(b, 1, count + 9, out);
}

static void frame(int ah, int kind, int pp)
{
    /* a framing block has no data and carries the part in byte 10 */
    unsigned char b[13] = {0xF0, 0x43, 0x00, 0x7F, 0x1C, 0x00, 0x04, 0x02, (unsigned char)ah, (unsigned char)kind, (unsigned char)pp, 0, 0xF7};
    int sum = 0x02 + ah + kind + pp;
    b[11] = (unsigned char)((128 - sum % 128) % 128);
    fwrite(b, 1, 13, out);
}

static void name(unsigned char *d, const char *s)
{
    memset(d, ' ', 20);
    memcpy(d, s, strlen(s));
}

/* An effect block: type (0, 0), preset 0, each of the 24 parameters 1; on at offset on. */
static void effect(int ah, int am, int len, int on)
{
    unsigned char d[128] = {0};
    for (int i = 0; i < 24; i++) d[4 + 2 * i] = 1;
    if (on >= 0) d[on] = 1;
    block(ah, am, d, len);
}

static void open_dump(const char *dir, const char *file)
{
    char path[4096];
    snprintf(path, sizeof path, "%s/%s", dir, file);
    out = fopen(path, "wb");
}

/* The blocks every part has. */
static void part_common(int pp, const char *title, int category, int subcategory)
{
    unsigned char d[128] = {0};
    name(d, title);
    d[20] = (unsigned char)category;
    d[21] = (unsigned char)subcategory;
    d[22] = 1;                       /* part on */
    d[29] = 127; d[31] = 127;        /* velocity and note upper limits */
    d[32] = 62; d[33] = 66;          /* pitch bend range */
    d[36] = 100; d[37] = 64; d[44] = 127;
    d[41] = 20; d[42] = 10;
    block(0x31, pp, d, 117);
    memset(d, 0, sizeof d);
    block(0x31, 0x10 + pp, d, 49);   /* motion sequence lanes */
    effect(0x31, 0x20 + pp, 51, -1);
    effect(0x31, 0x30 + pp, 51, -1);
    memset(d, 0, sizeof d);
    d[3] = 5;                        /* part LFO speed */
    block(0x31, 0x40 + pp, d, 39);
    memset(d, 0, sizeof d);
    d[0] = 1; d[10] = 127; d[12] = 127; d[70] = 1;  /* arp on, limits, slot 1 = arp 1 */
    block(0x31, 0x60 + pp, d, 92);
    memset(d, 0, sizeof d);
    d[0] = 8; d[2] = 49; d[8] = 64;      /* part assign knob 1 -> a part destination */
    d[9] = 19; d[11] = 50; d[17] = 64;   /* motion sequence lane 2 -> a part destination */
    block(0x38, pp, d, 117);
    memset(d, 0, sizeof d);
    block(0x38, 0x10 + pp, d, 27);
}

int main(int argc, char **argv)
{
    const char *dir = argc > 1 ? argv[1] : ".";
    unsigned char d[128];

    open_dump(dir, "Dump_C.bin");
    frame(0x0E, 0x53, 0);
    memset(d, 0, sizeof d);
    name(d, "Sample Performance");
    block(0x30, 0x40, d, 44);
    effect(0x30, 0x41, 71, 70);
    effect(0x30, 0x42, 72, 71);
    effect(0x30, 0x43, 51, -1);
    effect(0x30, 0x44, 51, -1);
    memset(d, 0, sizeof d);
    d[20] = 1;
    block(0x30, 0x45, d, 21);
    effect(0x30, 0x46, 72, 71);
    memset(d, 0, sizeof d);
    d[3] = 1;
    block(0x30, 0x47, d, 11);
    memset(d, 0, sizeof d);
    block(0x30, 0x48, d, 2);
    block(0x30, 0x49, d, 49);
    block(0x30, 0x4A, d, 1);
    d[0] = 64;                       /* super knob value; each assign knob 0 to 127 */
    for (int i = 0; i < 8; i++) d[2 + 2 * i] = 127;
    block(0x30, 0x4B, d, 27);
    memset(d, 0, sizeof d);
    d[1] = 100; d[2] = 64; d[7] = 127;
    block(0x30, 0x4E, d, 24);
    memset(d, 0, sizeof d);
    /* control sets: source, destination (2 bytes), ..., ratio 64 (x1) at +8 */
    d[0] = 8; d[2] = 124; d[8] = 64;     /* assign knob 1 -> part 1 assign knob 1 */
    d[9] = 9; d[11] = 54; d[17] = 64;    /* assign knob 2 -> a common destination */
    d[18] = 18; d[20] = 50; d[26] = 64;  /* motion sequence lane 1 -> a common destination */
    block(0x30, 0x51, d, 117);
    memset(d, 0, sizeof d);
    block(0x30, 0x52, d, 27);
    frame(0x0F, 0x53, 0);
    fclose(out);

    /* part 1: AWM, eight elements */
    open_dump(dir, "Dump_0.bin");
    frame(0x0E, 0x52, 0);
    part_common(0, "Sample AWM Part", 0, 0);
    for (int e = 0; e < 8; e++) {
        memset(d, 0, sizeof d);
        d[0] = 1;                    /* element on */
        d[4] = (unsigned char)(e % 3 + 1);  /* waveform 1..3 */
        d[14] = 127; d[16] = 127; d[40] = 100;
        block(0x41, 0x10 * e, d, 97);
    }
    for (int e = 0; e < 8; e++) {
        memset(d, 0, sizeof d);
        d[2] = 64;                   /* cutoff */
        block(0x42, 0x10 * e, d, 70);
    }
    frame(0x0F, 0x52, 0);
    fclose(out);

    /* part 2: FM, eight operators */
    open_dump(dir, "Dump_1.bin");
    frame(0x0E, 0x52, 1);
    part_common(1, "Sample FM Part", 1, 1);
    memset(d, 0, sizeof d);
    d[79] = 4;                       /* algorithm 5 */
    d[80] = 3;                       /* feedback */
    block(0x48, 1, d, 85);
    for (int o = 0; o < 8; o++) {
        memset(d, 0, sizeof d);
        d[4] = 1; d[26] = 100;       /* frequency, level */
        block(0x49, 0x10 * o + 1, d, 42);
    }
    frame(0x0F, 0x52, 1);
    fclose(out);

    /* part 3: Drum, keys 24..96 */
    open_dump(dir, "Dump_2.bin");
    frame(0x0E, 0x52, 2);
    part_common(2, "Sample Drum Part", 12, 0);
    for (int k = 0; k <= 0x48; k++) {
        memset(d, 0, sizeof d);
        d[7] = (unsigned char)(k % 2 ? 5 : 4);  /* waveform: kick, snare */
        d[5] = 100;
        block(0x52, k, d, 47);
    }
    frame(0x0F, 0x52, 2);
    fclose(out);
    return 0;
}
