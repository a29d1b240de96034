/*
 * Stand-in for MIDIIO.dll (a Windows MIDI I/O library) and for the instrument behind it.
 * Built as libMIDIIO.so, which Mono loads in place of MIDIIO.dll. Only the eight functions the
 * program calls are here. The instrument answers SysEx from a memory of dump files; see README.md.
 *
 * Settings (environment):
 *   MIDIIO_PORTS   port names offered as input and output ports, separated by ';'
 *   MIDIIO_MEMORY  folder with Dump_C.bin and Dump_<part>.bin, loaded anew when a port opens
 *   MIDIIO_LOG     optional: each message the program sends is appended as a line of hex bytes
 *   MIDIIO_INPUT   optional: lines of hex bytes handed to the program as incoming messages
 */
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define MAXMSG 512
#define MAXBLOCKS 128
#define COMMON 16

typedef struct { int len; unsigned char b[MAXMSG]; } Msg;
typedef struct { int count; Msg *blocks[MAXBLOCKS]; } Dump;  /* count 0: no dump */
typedef struct { unsigned char ah, am; unsigned char data[128]; } SysBlock;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Dump dumps[17];                 /* parts 0..15, then the common dump */
static SysBlock sysarea[64];
static int nsys;
static Msg queue[2048];
static int qhead, qtail;
static long input_pos;

static char *port_name(int id, char *out, int size)
{
    const char *p = getenv("MIDIIO_PORTS");
    out[0] = 0;
    if (!p) return out;
    for (int i = 0; *p; i++) {
        const char *e = strchr(p, ';');
        int n = e ? (int)(e - p) : (int)strlen(p);
        if (i == id) {
            if (n >= size) n = size - 1;
            memcpy(out, p, n);
            out[n] = 0;
            return out;
        }
        if (!e) break;
        p = e + 1;
    }
    return out;
}

static int port_count(void)
{
    const char *p = getenv("MIDIIO_PORTS");
    int n = (p && *p) ? 1 : 0;
    for (; p && *p; p++) if (*p == ';') n++;
    return n;
}

static void add_block(Dump *d, const unsigned char *b, int len)
{
    if (d->count >= MAXBLOCKS || len > MAXMSG) return;
    Msg *m = malloc(sizeof(Msg));
    m->len = len;
    memcpy(m->b, b, len);
    d->blocks[d->count++] = m;
}

static void clear_dump(Dump *d)
{
    for (int i = 0; i < d->count; i++) free(d->blocks[i]);
    d->count = 0;
}

/* Splits a file of bulk blocks (each F0 .. F7) into the dump. */
static void load_dump(Dump *d, const char *path)
{
    FILE *f = fopen(path, "rb");
    if (!f) return;
    unsigned char buf[MAXMSG];
    int len = 0, c;
    while ((c = fgetc(f)) != EOF) {
        if (c == 0xF0) len = 0;
        if (len < MAXMSG) buf[len++] = (unsigned char)c;
        if (c == 0xF7 && buf[0] == 0xF0) { add_block(d, buf, len); len = 0; }
    }
    fclose(f);
}

/* Each opening starts from the files again, with nothing queued. */
static void load_memory(void)
{
    const char *dir = getenv("MIDIIO_MEMORY");
    char path[4096];
    for (int w = 0; w < 17; w++) clear_dump(&dumps[w]);
    nsys = 0;
    qhead = qtail = 0;
    input_pos = 0;
    if (!dir) return;
    snprintf(path, sizeof path, "%s/Dump_C.bin", dir);
    load_dump(&dumps[COMMON], path);
    for (int i = 0; i < 16; i++) {
        snprintf(path, sizeof path, "%s/Dump_%d.bin", dir, i);
        load_dump(&dumps[i], path);
    }
}

static void enqueue(const unsigned char *b, int len)
{
    if ((qtail + 1) % 2048 == qhead) return;
    queue[qtail].len = len;
    memcpy(queue[qtail].b, b, len);
    qtail = (qtail + 1) % 2048;
}

/* Byte 7 takes the id of the request, so the checksum over bytes 7..7+count-1 is made anew. */
static void enqueue_block(const Msg *m, int id)
{
    Msg out = *m;
    int count = out.b[5] * 128 + out.b[6], sum = 0;
    out.b[7] = (unsigned char)id;
    if (7 + count < out.len - 1) {
        for (int i = 7; i < 7 + count; i++) sum += out.b[i];
        out.b[7 + count] = (unsigned char)((128 - sum % 128) % 128);
    }
    enqueue(out.b, out.len);
}

static void enqueue_dump(int which, int id, int kind, int pp)
{
    Dump *d = &dumps[which];
    int closed = 0;
    for (int i = 0; i < d->count; i++) {
        enqueue_block(d->blocks[i], id);
        if (d->blocks[i]->b[8] == 0x0F) { closed = 1; break; }
    }
    if (!closed) {
        Msg end = {13, {0xF0, 0x43, 0x00, 0x7F, 0x1C, 0x00, 0x04, 0, 0x0F, (unsigned char)kind, (unsigned char)pp, 0, 0xF7}};
        enqueue_block(&end, id);
    }
}

static Msg *find_block(int ah, int am, int *which)
{
    for (int w = 0; w < 17; w++)
        for (int i = 0; i < dumps[w].count; i++) {
            Msg *m = dumps[w].blocks[i];
            if (m->len > 11 && m->b[8] == ah && m->b[9] == am && m->b[10] == 0) {
                if (which) *which = w;
                return m;
            }
        }
    return NULL;
}

static unsigned char *sys_block(int ah, int am)
{
    for (int i = 0; i < nsys; i++)
        if (sysarea[i].ah == ah && sysarea[i].am == am) return sysarea[i].data;
    if (nsys == 64) return sysarea[63].data;
    sysarea[nsys].ah = (unsigned char)ah;
    sysarea[nsys].am = (unsigned char)am;
    memset(sysarea[nsys].data, 0, sizeof sysarea[nsys].data);
    return sysarea[nsys++].data;
}

/* Data byte at offset al of block ah am 00, or in the system area when no dump holds the block. */
static unsigned char *param_byte(int ah, int am, int al)
{
    Msg *m = find_block(ah, am, NULL);
    if (!m) return al < 128 ? sys_block(ah, am) + al : NULL;
    int datalen = m->len - 13;
    return al < datalen ? &m->b[11 + al] : NULL;
}

/* The part a block address belongs to, or COMMON. */
static int part_of(int ah, int am)
{
    if (ah >= 0x50 && ah <= 0x5F) return ah - 0x50;
    if ((ah >= 0x31 && ah <= 0x38) || ah == 0x41 || ah == 0x42 || ah == 0x48 || ah == 0x49) return am & 0x0F;
    return COMMON;
}

static void store_block(const unsigned char *b, int len)
{
    int which;
    if (len >= 13 && b[8] == 0x0E && b[9] == 0x52 && b[10] < 16) {
        /* A part's bulk header starts that part's dump anew: the blocks that follow make it up. */
        clear_dump(&dumps[b[10]]);
        add_block(&dumps[b[10]], b, len);
        return;
    }
    if (len < 13 || b[8] == 0x0E || b[8] == 0x0F) return;
    for (int w = 0; w < 17; w++)
        for (int i = 0; i < dumps[w].count; i++) {
            Msg *m = dumps[w].blocks[i];
            if (m->len > 11 && m->b[8] == b[8] && m->b[9] == b[9] && m->b[10] == b[10]) {
                m->len = len;
                memcpy(m->b, b, len);
                return;
            }
        }
    which = part_of(b[8], b[9]);
    Dump *d = &dumps[which];
    int kind = which == COMMON ? 0x53 : 0x52, pp = which == COMMON ? 0 : which;
    if (d->count == 0) {
        unsigned char start[13] = {0xF0, 0x43, 0x00, 0x7F, 0x1C, 0x00, 0x04, b[7], 0x0E, (unsigned char)kind, (unsigned char)pp, 0, 0xF7};
        add_block(d, start, 13);
    }
    /* The new block goes before the closing 0F block. */
    Msg *last = d->count ? d->blocks[d->count - 1] : NULL;
    if (last && last->b[8] == 0x0F) {
        d->count--;
        add_block(d, b, len);
        d->blocks[d->count++] = last;
    } else {
        add_block(d, b, len);
    }
}

static void log_message(const unsigned char *b, int len)
{
    const char *path = getenv("MIDIIO_LOG");
    if (!path) return;
    FILE *f = fopen(path, "a");
    if (!f) return;
    for (int i = 0; i < len; i++) fprintf(f, i ? " %02X" : "%02X", b[i]);
    fputc('\n', f);
    fclose(f);
}

static void handle(const unsigned char *b, int len)
{
    if (len < 10 || b[0] != 0xF0 || b[1] != 0x43 || b[3] != 0x7F || b[4] != 0x1C) return;
    int kind = b[2] & 0xF0, n = b[2] & 0x0F;
    if (kind == 0x20) {                                   /* bulk dump request */
        if (b[6] == 0x0E && b[7] == 0x53) enqueue_dump(COMMON, b[5], 0x53, 0);
        else if (b[6] == 0x0E && b[7] == 0x52 && b[8] < 16) enqueue_dump(b[8], b[5], 0x52, b[8]);
    } else if (kind == 0x30) {                            /* parameter request */
        unsigned char r[12] = {0xF0, 0x43, (unsigned char)(0x10 | n), 0x7F, 0x1C, b[5], b[6], b[7], b[8], 0, 0, 0xF7};
        for (int i = 0; i < 2; i++) {
            unsigned char *p = param_byte(b[6], b[7], b[8] + i);
            r[9 + i] = p ? *p : 0;
        }
        enqueue(r, 12);
    } else if (kind == 0x10) {                            /* parameter write */
        for (int i = 9; i < len - 1; i++) {
            unsigned char *p = param_byte(b[6], b[7], b[8] + i - 9);
            if (p) *p = b[i];
        }
    } else if (kind == 0x00) {                            /* bulk block */
        store_block(b, len);
    }
}

/* The next line of MIDIIO_INPUT that has been written out in full, as bytes. */
static int next_input(unsigned char *buf, int size)
{
    const char *path = getenv("MIDIIO_INPUT");
    char line[4096];
    int n = 0;
    if (!path) return 0;
    FILE *f = fopen(path, "r");
    if (!f) return 0;
    fseek(f, input_pos, SEEK_SET);
    while (fgets(line, sizeof line, f) && strchr(line, '\n')) {
        input_pos = ftell(f);
        char *p = line, *end;
        n = 0;
        for (long v = strtol(p, &end, 16); end != p && n < size; v = strtol(p, &end, 16)) {
            buf[n++] = (unsigned char)v;
            p = end;
        }
        if (n) break;
    }
    fclose(f);
    return n;
}

int MIDIIn_GetDeviceNum(void) { return port_count(); }

int MIDIIn_GetDeviceNameA(int id, char *name, int len)
{
    char buf[256];
    port_name(id, buf, sizeof buf);
    snprintf(name, len, "%s", buf);
    return (int)strlen(name);
}

static int open_port(const char *name)
{
    char buf[256];
    for (int i = 0; i < port_count(); i++)
        if (name && strcmp(port_name(i, buf, sizeof buf), name) == 0) {
            pthread_mutex_lock(&lock);
            load_memory();
            pthread_mutex_unlock(&lock);
            return i + 1;
        }
    return 0;
}

int MIDIOut_OpenA(const char *name) { return open_port(name); }
int MIDIIn_OpenA(const char *name) { return open_port(name); }
int MIDIOut_Close(int h) { return h ? 1 : 0; }
int MIDIIn_Close(int h) { return h ? 1 : 0; }

int MIDIOut_PutMIDIMessage(int h, const unsigned char *msg, int len)
{
    if (!h || len <= 0) return 0;
    pthread_mutex_lock(&lock);
    log_message(msg, len);
    handle(msg, len);
    pthread_mutex_unlock(&lock);
    return len;
}

int MIDIIn_GetMIDIMessage(int h, unsigned char *buf, int len)
{
    int n = 0;
    if (!h) return 0;
    pthread_mutex_lock(&lock);
    if (qhead != qtail) {
        n = queue[qhead].len < len ? queue[qhead].len : len;
        memcpy(buf, queue[qhead].b, n);
        qhead = (qhead + 1) % 2048;
    } else {
        n = next_input(buf, len);
    }
    pthread_mutex_unlock(&lock);
    return n;
}
