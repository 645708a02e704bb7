/*
 * Stand-in for the ADwin device and its Windows driver DLL (adwin32.dll / adwin64.dll).
 *
 * A plain shared library (libadwin.so) that exports the entry points the project declares:
 * the e_* set of 004_AlreVia/src/Driver/NativeMethods.vb and the legacy set of
 * 006_ADbasic6/src/ADbasic6/ClassADwin.vb (Lib "adwin32.dll").  Where both sets share a name,
 * one function serves both.  Mono maps the DLL names to this file by a dllmap.
 *
 * Per device number it keeps in memory: Par and FPar (indexed by the 16-bit number, so the
 * system slots below 1 and above 80 exist too), Data_1..Data_255 (array, FIFO or string),
 * 15 process slots and a word memory for Peek/Poke.  Boot takes the processor from the boot
 * file; load reads a process file written by the compiler stand-in (stubs/compiler) and
 * declares its Data/FIFO arrays.  No process code is run: a started process changes its status
 * word, and what a process reports (a stack-test process its used stack, the bootloader control
 * process its answers) comes from its process file.  The boot flash of a boot file that names
 * one is kept over boots.  State lives as long as the calling process.
 *
 * Settings (not code) give the device list: the environment variable ADWIN_DEVICES, else the
 * file named by ADWIN_CONFIG, else libadwin.conf beside this library.  Lines/entries:
 *   device <number> <usb|tcp|link> [serial=<n>] [ip=<a.b.c.d>] [mac=<hex>]
 *   language <0|1|2>
 * In ADWIN_DEVICES the entries are separated by ';' and "device" may be left out.
 */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdint.h>
#include <math.h>
#include <dirent.h>
#include <dlfcn.h>
#include <pthread.h>

#define EXPORT __attribute__((visibility("default")))
#define DLL_VERSION 3000500
#define NDATA 256
#define NPROC 16

/* Error codes: the link codes known from the callers, plus this stand-in's own. */
enum {
    E_OK = 0, E_LINK_UNKNOWN = 11, E_DATA_SMALL = 100, E_FIFO_SMALL = 101, E_FIFO_EMPTY = 102,
    E_NET = 1000, E_NOT_BOOTED = 20, E_BOOT_FILE = 21, E_BOOT_FOREIGN = 22,
    E_PROC_FILE = 30, E_PROC_FOREIGN = 31, E_PROC_CPU = 32, E_PROC_NUMBER = 33,
    E_PROC_NOT_LOADED = 34, E_PROC_RUNNING = 35, E_DATA_NUMBER = 40, E_DATA_UNDECLARED = 41,
    E_NOT_FIFO = 42, E_TYPE = 43, E_FILE_WRITE = 44, E_FILE_READ = 45, E_MEMTYPE = 46,
    E_DATA_DECLARED = 47
};

static const struct { int code; const char *en, *de; } texts[] = {
    {E_OK, "No error.", "Kein Fehler."},
    {1, "Timeout on writing to the ADwin system.", "Zeitueberschreitung beim Schreiben zum ADwin-System."},
    {2, "Timeout on reading from the ADwin system.", "Zeitueberschreitung beim Lesen vom ADwin-System."},
    {E_LINK_UNKNOWN, "The device number is unknown (not in the device settings).", "Die Geraetenummer ist unbekannt (nicht in den Geraeteeinstellungen)."},
    {E_NOT_BOOTED, "The ADwin system is not booted.", "Das ADwin-System ist nicht gebootet."},
    {E_BOOT_FILE, "The boot file cannot be opened.", "Die Boot-Datei kann nicht geoeffnet werden."},
    {E_BOOT_FOREIGN, "The file is not a boot file.", "Die Datei ist keine Boot-Datei."},
    {E_PROC_FILE, "The process file cannot be opened.", "Die Prozessdatei kann nicht geoeffnet werden."},
    {E_PROC_FOREIGN, "The file is not a process file.", "Die Datei ist keine Prozessdatei."},
    {E_PROC_CPU, "The process file was compiled for another processor.", "Die Prozessdatei wurde fuer einen anderen Prozessor uebersetzt."},
    {E_PROC_NUMBER, "The process number is out of range (1..15).", "Die Prozessnummer liegt ausserhalb des Bereichs (1..15)."},
    {E_PROC_NOT_LOADED, "The process is not loaded.", "Der Prozess ist nicht geladen."},
    {E_PROC_RUNNING, "The process is running.", "Der Prozess laeuft."},
    {E_DATA_NUMBER, "The data number is out of range (1..255).", "Die Datennummer liegt ausserhalb des Bereichs (1..255)."},
    {E_DATA_UNDECLARED, "The data array is not declared.", "Das Datenfeld ist nicht deklariert."},
    {E_NOT_FIFO, "The data array is not a FIFO.", "Das Datenfeld ist kein FIFO."},
    {E_TYPE, "The data type does not fit the data array.", "Der Datentyp passt nicht zum Datenfeld."},
    {E_FILE_WRITE, "The file cannot be written.", "Die Datei kann nicht geschrieben werden."},
    {E_FILE_READ, "The file cannot be read.", "Die Datei kann nicht gelesen werden."},
    {E_MEMTYPE, "The memory type does not exist on this processor.", "Der Speichertyp existiert auf diesem Prozessor nicht."},
    {E_DATA_DECLARED, "The data array is declared with another type or size.", "Das Datenfeld ist mit anderem Typ oder anderer Groesse deklariert."},
    {E_DATA_SMALL, "The data array is too small.", "Das Datenfeld ist zu klein."},
    {E_FIFO_SMALL, "The FIFO has too little free space.", "Der FIFO hat zu wenig freie Plaetze."},
    {E_FIFO_EMPTY, "The FIFO holds too few values.", "Der FIFO enthaelt zu wenige Werte."},
    {E_NET, "Network error: there is no network device.", "Netzwerkfehler: es gibt kein Netzwerkgeraet."},
};

/* DataTypes codes (int_e_CreateData, e_GetDataTyp) */
enum { T_INT8 = 1, T_INT16 = 2, T_INT32 = 3, T_LONG = 4, T_SINGLE = 5, T_DOUBLE = 6, T_INT64 = 7, T_STRING = 8 };

typedef struct { int key; int32_t val; } Word;

typedef struct {
    int type, fifo, size, location;   /* type 0: not declared; size = last valid index */
    int64_t *iv; double *fv; char *sv;/* storage for index 0..size (integer, float or string) */
    int head, count;                  /* FIFO ring (over elements 1..size) */
} Data;

/* A bootloader control process names its data array and the values it reports (see loader_*). */
typedef struct { int data, version, magic, sector, entries, table; } Loader;

typedef struct { int loaded, priority, lowlevel, trigger, debug, timing, stack, stacktest, stackuse; Loader bl; } Proc;

typedef struct Device {
    int no, conn, serial, ip, mac_hi, mac_lo;
    int booted, cpu, card, btlversion, sanitize;
    int32_t par[65536];
    double fpar[65536];
    Data data[NDATA];
    Proc proc[NPROC];
    int mem_free[7];
    int flash_size; int32_t *flash;   /* the boot flash (QSPI) of the boot file; kept over boots */
    Word *mem; int nmem, capmem;
    int32_t dac[64], digout;
    struct Device *next;
} Device;

static pthread_mutex_t lock = PTHREAD_RECURSIVE_MUTEX_INITIALIZER_NP;
static Device *devices;
static int configured, language, last_error, sanitize_flag;

/* ------------------------------------------------------------------ settings */

static void parse_entry(char *s)
{
    char *tok[8]; int n = 0;
    for (char *t = strtok(s, " \t\r\n"); t && n < 8; t = strtok(NULL, " \t\r\n")) tok[n++] = t;
    if (n == 0 || tok[0][0] == '#') return;
    int i = 0;
    if (!strcasecmp(tok[0], "language") && n > 1) { language = atoi(tok[1]); return; }
    if (!strcasecmp(tok[0], "device")) i = 1;
    if (i >= n || atoi(tok[i]) <= 0) return;
    Device *d = calloc(1, sizeof(Device));
    d->no = atoi(tok[i]);
    d->conn = 1;
    for (int k = i + 1; k < n; k++) {
        char *v = strchr(tok[k], '=');
        if (!strcasecmp(tok[k], "usb")) d->conn = 1;
        else if (!strcasecmp(tok[k], "tcp")) d->conn = 2;
        else if (!strcasecmp(tok[k], "link")) d->conn = 0;
        else if (v && !strncasecmp(tok[k], "serial=", 7)) d->serial = atoi(v + 1);
        else if (v && !strncasecmp(tok[k], "ip=", 3)) {
            unsigned a, b, c, e;
            if (sscanf(v + 1, "%u.%u.%u.%u", &a, &b, &c, &e) == 4) d->ip = (int)(a | b << 8 | c << 16 | e << 24);
        } else if (v && !strncasecmp(tok[k], "mac=", 4)) {
            unsigned long long m = strtoull(v + 1, NULL, 16);
            d->mac_hi = (int)(m >> 32) & 0xFFFF; d->mac_lo = (int)(m & 0xFFFFFFFF);
        }
    }
    d->next = devices; devices = d;
}

static void configure(void)
{
    if (configured) return;
    configured = 1;
    char line[512];
    const char *env = getenv("ADWIN_DEVICES");
    if (env && *env) {
        char *copy = strdup(env), *save = NULL;
        for (char *e = strtok_r(copy, ";", &save); e; e = strtok_r(NULL, ";", &save)) {
            snprintf(line, sizeof line, "%s", e); parse_entry(line);
        }
        free(copy);
        return;
    }
    char path[4096];
    const char *cfg = getenv("ADWIN_CONFIG");
    if (cfg && *cfg) snprintf(path, sizeof path, "%s", cfg);
    else {
        Dl_info info;
        if (!dladdr((void *)configure, &info) || !info.dli_fname) return;
        snprintf(path, sizeof path, "%s", info.dli_fname);
        char *slash = strrchr(path, '/');
        snprintf(slash ? slash + 1 : path, sizeof path - (slash ? (size_t)(slash + 1 - path) : 0), "libadwin.conf");
    }
    FILE *f = fopen(path, "r");
    if (!f) return;
    while (fgets(line, sizeof line, f)) parse_entry(line);
    fclose(f);
}

static Device *dev_find(int no, int *err)
{
    configure();
    for (Device *d = devices; d; d = d->next) if (d->no == no) return d;
    if (err) *err = E_LINK_UNKNOWN;
    return NULL;
}

static Device *dev_booted(int no, int *err)
{
    Device *d = dev_find(no, err);
    if (d && !d->booted) { *err = E_NOT_BOOTED; return NULL; }
    return d;
}

/* ------------------------------------------------------------------ files */

/* Opens a file named by a caller that may write Windows paths: backslashes become slashes and,
   where a name does not exist as written, each part is looked up without regard to case. */
static FILE *open_path(const char *name, const char *mode)
{
    FILE *f = fopen(name, mode);
    if (f) return f;
    char p[4096], out[4096];
    snprintf(p, sizeof p, "%s", name);
    for (char *c = p; *c; c++) if (*c == '\\') *c = '/';
    if ((f = fopen(p, mode))) return f;
    out[0] = 0;
    char *save = NULL, *part = strtok_r(p, "/", &save);
    if (p[0] == '/' || name[0] == '/' || name[0] == '\\') strcpy(out, "/");
    while (part) {
        char *next = strtok_r(NULL, "/", &save);
        char cand[4096];
        snprintf(cand, sizeof cand, "%s%s%s", out, (*out && out[strlen(out) - 1] != '/') ? "/" : "", part);
        if (!next && strchr(mode, 'w')) { snprintf(out, sizeof out, "%s", cand); break; }
        FILE *probe = fopen(cand, "r");
        if (probe) fclose(probe);
        else {
            DIR *dir = opendir(*out ? out : ".");
            struct dirent *e;
            while (dir && (e = readdir(dir)))
                if (!strcasecmp(e->d_name, part)) {
                    snprintf(cand, sizeof cand, "%s%s%s", out, (*out && out[strlen(out) - 1] != '/') ? "/" : "", e->d_name);
                    break;
                }
            if (dir) closedir(dir);
        }
        snprintf(out, sizeof out, "%s", cand);
        part = next;
    }
    return fopen(out, mode);
}

/* Reads "key=value" from a stand-in file; returns 1 if found. */
static int file_key(const char *text, const char *key, char *val, size_t n)
{
    size_t k = strlen(key);
    for (const char *l = text; l && *l; l = strchr(l, '\n') ? strchr(l, '\n') + 1 : NULL)
        if (!strncasecmp(l, key, k) && l[k] == '=') {
            size_t i = 0;
            for (l += k + 1; *l && *l != '\n' && *l != '\r' && i + 1 < n; l++) val[i++] = *l;
            val[i] = 0;
            return 1;
        }
    return 0;
}

static char *read_all(const char *name)
{
    FILE *f = open_path(name, "rb");
    if (!f) return NULL;
    char *buf = malloc(1 << 20);
    size_t n = fread(buf, 1, (1 << 20) - 1, f);
    buf[n] = 0;
    fclose(f);
    return buf;
}

/* ------------------------------------------------------------------ memory and process table */

static int32_t *mem_at(Device *d, int addr, int create)
{
    for (int i = 0; i < d->nmem; i++) if (d->mem[i].key == addr) return &d->mem[i].val;
    if (!create) return NULL;
    if (d->nmem == d->capmem) {
        d->capmem = d->capmem ? 2 * d->capmem : 1024;
        d->mem = realloc(d->mem, d->capmem * sizeof(Word));
    }
    d->mem[d->nmem].key = addr; d->mem[d->nmem].val = 0;
    return &d->mem[d->nmem++].val;
}
static void mem_set(Device *d, int addr, int32_t v) { *mem_at(d, addr, 1) = v; }
static int32_t mem_get(Device *d, int addr) { int32_t *p = mem_at(d, addr, 0); return p ? *p : 0; }

static int is_t12(Device *d) { return d->cpu == 1012 || d->cpu == 10121; }
static int status_slot(int n) { return n < 11 ? -100 + n : 4890 + n; }
static int delay_slot(int n) { return n < 11 ? -90 + n : 4900 + n; }
#define PAR(d, n) ((d)->par[(uint16_t)(int16_t)(n)])
/* T12: a stack test request names the process in Par 99; each process's used stack is in 29020 + n */
#define STACK_REQUEST_SLOT 99
#define USED_STACK_SLOT 29020
#define FPAR(d, n) ((d)->fpar[(uint16_t)(int16_t)(n)])

/* Writes the process table that ProcessInfo reads: per process a base address, the delay, the
   debug code and a config word (1 timing, 2 debug, 16 stack size), plus a 32-word block at the
   base address with the trigger and priority words. */
static void table_update(Device *d, int n)
{
    int table, base_i, delay_i, debug_i, conf_i, trig_i, prio_i, low_i, timer_val;
    Proc *p = &d->proc[n];
    switch (d->cpu) {
    case 1000: case 1010:
        table = d->cpu == 1000 ? 196608 : 327680;
        base_i = n; delay_i = 34 + n; debug_i = 68 + n; conf_i = 85 + n;
        trig_i = 3; prio_i = 15; low_i = 21; timer_val = 1; break;
    case 1011:
        table = 1048576; base_i = n; delay_i = 32 + 2 * n; debug_i = 80 + n; conf_i = 96 + n;
        trig_i = 3; prio_i = 24; low_i = 25; timer_val = 0; break;
    case 1012: case 10121:
        table = PAR(d, 30000); base_i = 15 * n; delay_i = 15 * n + 2; conf_i = 15 * n + 4; debug_i = 15 * n + 6;
        trig_i = 5; prio_i = 21; low_i = 22; timer_val = 0; break;
    default: return;   /* T2..T8 keep everything in Par slots */
    }
    int base = table + 0x1000 + n * 1024;
    mem_set(d, table + base_i, p->loaded ? base : 0);
    mem_set(d, table + delay_i, PAR(d, delay_slot(n)));
    mem_set(d, table + debug_i, 0);
    mem_set(d, table + conf_i, (p->timing ? 1 : 0) | (p->debug ? 2 : 0) | (p->stacktest ? 16 : 0));
    /* trigger word: timer and external differ per processor (see ProcessInfo) */
    int ext = p->trigger != 1;
    int trig = d->cpu == 1011 ? (ext ? 1 : 0) : is_t12(d) ? (ext ? 1 : 0) : (ext ? 0 : timer_val);
    if (is_t12(d)) mem_set(d, base + 3, 1);
    mem_set(d, base + trig_i, trig);
    mem_set(d, base + prio_i, p->priority == 2 ? 1 : 0);
    mem_set(d, base + low_i, p->lowlevel);
    mem_set(d, base + 6, p->loaded ? base + 32 : 0);
    /* the stack the loader sets up: the compiled size (KiB) and the 20000 bytes the system keeps */
    if (p->stack) mem_set(d, base + 796, p->stack * 1024 + 20000);
}

/* ------------------------------------------------------------------ data arrays */

static int elem_is_float(int type) { return type == T_SINGLE || type == T_DOUBLE; }

static void data_free(Data *a)
{
    free(a->iv); free(a->fv); free(a->sv);
    memset(a, 0, sizeof *a);
}

static void data_declare(Data *a, int type, int size, int fifo, int location)
{
    data_free(a);
    a->type = type; a->size = size; a->fifo = fifo; a->location = location;
    if (type == T_STRING) a->sv = calloc(size + 1, 1);
    else if (elem_is_float(type)) a->fv = calloc(size + 1, sizeof(double));
    else a->iv = calloc(size + 1, sizeof(int64_t));
}

static int mem_words(int type, int size) { return type == T_DOUBLE || type == T_INT64 ? 2 * size : type == T_STRING ? size / 4 + 1 : size; }

static Data *data_get(Device *d, int nr, int *err)
{
    if (nr < 1 || nr >= NDATA) { *err = E_DATA_NUMBER; return NULL; }
    if (!d->data[nr].type) { *err = E_DATA_UNDECLARED; return NULL; }
    return &d->data[nr];
}

/* Stores a value given in transfer type xt (10 Int8, 1 Int16, 2 Int32, 5 Single, 6 Double,
   7 Int64) at element i, converting it to the element type. */
static void put_elem(Device *d, Data *a, int i, const void *src, int k, int xt)
{
    double f = 0; int64_t v = 0;
    switch (xt) {
    case 10: v = ((const uint8_t *)src)[k]; f = v; break;
    case 1: v = ((const int16_t *)src)[k]; f = v; break;
    case 2: v = ((const int32_t *)src)[k]; f = v; break;
    case 7: v = ((const int64_t *)src)[k]; f = (double)v; break;
    case 5: f = ((const float *)src)[k]; v = (int64_t)llround(f); break;
    case 6: f = ((const double *)src)[k]; v = (int64_t)llround(f); break;
    }
    (void)d;
    if (elem_is_float(a->type)) a->fv[i] = a->type == T_SINGLE ? (float)f : f;
    else switch (a->type) {
        case T_INT8: a->iv[i] = (uint8_t)v; break;
        case T_INT16: a->iv[i] = (int16_t)v; break;
        case T_INT32: case T_LONG: a->iv[i] = (int32_t)v; break;
        default: a->iv[i] = v;
    }
}

static double clean(Device *d, double f) { return (sanitize_flag || d->sanitize) && !isfinite(f) ? 0.0 : f; }

static void get_elem(Device *d, Data *a, int i, void *dst, int k, int xt)
{
    int fl = elem_is_float(a->type);
    double f = fl ? clean(d, a->fv[i]) : (double)a->iv[i];
    int64_t v = fl ? (int64_t)llround(f) : a->iv[i];
    switch (xt) {
    case 10: ((uint8_t *)dst)[k] = (uint8_t)v; break;
    case 1: ((int16_t *)dst)[k] = (int16_t)v; break;
    case 2: ((int32_t *)dst)[k] = (int32_t)v; break;
    case 7: ((int64_t *)dst)[k] = v; break;
    case 5: ((float *)dst)[k] = (float)f; break;
    case 6: ((double *)dst)[k] = f; break;
    }
}

static int xfer_ok(int xt) { return xt == 10 || xt == 1 || xt == 2 || xt == 5 || xt == 6 || xt == 7; }

static int data_transfer(void *arr, int xt, int nr, int start, int count, int dev, int set)
{
    int err = 0;
    Device *d = dev_booted(dev, &err);
    Data *a = d ? data_get(d, nr, &err) : NULL;
    if (!a) return err;
    if (a->type == T_STRING || !xfer_ok(xt) || !arr) return E_TYPE;
    if (start < 1 || count < 0 || (long)start + count - 1 > a->size) return E_DATA_SMALL;
    for (int k = 0; k < count; k++)
        if (set) put_elem(d, a, start + k, arr, k, xt); else get_elem(d, a, start + k, arr, k, xt);
    return 0;
}

static int fifo_transfer(void *arr, int xt, int nr, int count, int dev, int set)
{
    int err = 0;
    Device *d = dev_booted(dev, &err);
    Data *a = d ? data_get(d, nr, &err) : NULL;
    if (!a) return err;
    if (!a->fifo) return E_NOT_FIFO;
    if (!xfer_ok(xt) || !arr) return E_TYPE;
    if (count < 0) return E_DATA_SMALL;
    if (set && count > a->size - a->count) return E_FIFO_SMALL;
    if (!set && count > a->count) return E_FIFO_EMPTY;
    for (int k = 0; k < count; k++) {
        if (set) {
            put_elem(d, a, 1 + (a->head + a->count) % a->size, arr, k, xt);
            a->count++;
        } else {
            get_elem(d, a, 1 + a->head, arr, k, xt);
            a->head = (a->head + 1) % a->size; a->count--;
        }
    }
    return 0;
}

/* ------------------------------------------------------------------ boot and load */

static int cpu_from_file(const char *text)
{
    char v[64];
    if (strncmp(text, "ADwin stand-in boot file", 24) || !file_key(text, "processor", v, sizeof v)) return 0;
    return atoi(v);
}

static void reset_device(Device *d)
{
    for (int i = 0; i < NDATA; i++) data_free(&d->data[i]);
    memset(d->par, 0, sizeof d->par);
    memset(d->fpar, 0, sizeof d->fpar);
    memset(d->proc, 0, sizeof d->proc);
    d->nmem = 0;
    memset(d->dac, 0, sizeof d->dac); d->digout = 0;
}

static int do_boot(const char *file, int dev, int *err)
{
    *err = 0;
    Device *d = dev_find(dev, err);
    if (!d) return 0;
    char *text = read_all(file);
    if (!text) { *err = E_BOOT_FILE; return 0; }
    int cpu = cpu_from_file(text);
    char v[64];
    if (!cpu) { free(text); *err = E_BOOT_FOREIGN; return 0; }
    reset_device(d);
    d->booted = 1; d->cpu = cpu;
    d->card = file_key(text, "card", v, sizeof v) ? atoi(v) : 1;
    d->btlversion = file_key(text, "version", v, sizeof v) ? atoi(v) : DLL_VERSION;
    int memory = file_key(text, "memory", v, sizeof v) ? atoi(v) : 1000000;
    int flash = file_key(text, "flash", v, sizeof v) ? atoi(v) / 4 * 4 : 0;
    if (flash != d->flash_size) {
        free(d->flash);
        d->flash = flash > 0 ? calloc(flash / 4, 4) : NULL;
        d->flash_size = flash;
    }
    for (int i = 0; i < 7; i++) d->mem_free[i] = memory;
    free(text);
    if (is_t12(d)) PAR(d, 30000) = 0x100000;
    return 8000;
}

static int default_location(Device *d) { return is_t12(d) ? 5 : d->cpu <= 146 ? 0 : 3; }

static int do_load(const char *file, int dev, int *err)
{
    *err = 0;
    Device *d = dev_booted(dev, err);
    if (!d) return 0;
    char *text = read_all(file), v[256];
    if (!text) { *err = E_PROC_FILE; return 0; }
    if (strncmp(text, "ADwin stand-in process file", 27)) { free(text); *err = E_PROC_FOREIGN; return 0; }
    int cpu = file_key(text, "processor", v, sizeof v) ? atoi(v) : 0;
    int n = file_key(text, "process", v, sizeof v) ? atoi(v) : 0;
    if (cpu != d->cpu) { free(text); *err = E_PROC_CPU; return 0; }
    if (n < 1 || n >= NPROC) { free(text); *err = E_PROC_NUMBER; return 0; }
    if (PAR(d, status_slot(n)) != 0) { free(text); *err = E_PROC_RUNNING; return 0; }
    /* declare the global arrays the process names: "data=<nr> <type> <size> [fifo]" */
    for (const char *l = text; l && *l; l = strchr(l, '\n') ? strchr(l, '\n') + 1 : NULL) {
        int nr, type, size; char kind[16] = "";
        if (sscanf(l, "data=%d %d %d %15s", &nr, &type, &size, kind) >= 3 && nr > 0 && nr < NDATA && size > 0) {
            int fifo = !strncasecmp(kind, "fifo", 4);
            Data *a = &d->data[nr];
            if (a->type == type && a->size == size && a->fifo == fifo) continue;   /* keeps its values */
            if (a->type) d->mem_free[a->location] += mem_words(a->type, a->size);
            data_declare(a, type, size, fifo, default_location(d));
            d->mem_free[a->location] -= mem_words(type, size);
        }
    }
    Proc *p = &d->proc[n];
    memset(p, 0, sizeof *p);
    p->loaded = 1;
    p->priority = file_key(text, "priority", v, sizeof v) && !strcasecmp(v, "low") ? 2 : 1;
    p->lowlevel = file_key(text, "lowlevel", v, sizeof v) ? atoi(v) : 0;
    p->trigger = file_key(text, "trigger", v, sizeof v) && strcasecmp(v, "timer") ? 2 : 1;
    p->debug = file_key(text, "debug", v, sizeof v) && atoi(v);
    p->timing = file_key(text, "timing", v, sizeof v) && atoi(v);
    p->stack = file_key(text, "stacksize", v, sizeof v) ? atoi(v) : 0;
    p->stacktest = file_key(text, "stacktest", v, sizeof v) && atoi(v);
    p->stackuse = file_key(text, "stackuse", v, sizeof v) ? atoi(v) : 0;
    if (is_t12(d)) PAR(d, USED_STACK_SLOT + n) = 0;   /* not started yet */
    if (file_key(text, "bootloader", v, sizeof v)) {
        p->bl.data = atoi(v);
        p->bl.version = file_key(text, "version", v, sizeof v) ? atoi(v) : 0;
        p->bl.magic = file_key(text, "magic", v, sizeof v) ? (int)strtoul(v, NULL, 0) : 0;
        p->bl.sector = file_key(text, "sector", v, sizeof v) ? atoi(v) : 0;
        p->bl.entries = file_key(text, "entries", v, sizeof v) ? atoi(v) : 0;
        p->bl.table = file_key(text, "table", v, sizeof v) ? atoi(v) : 0;
    }
    if (p->timing && !d->data[250].type) data_declare(&d->data[250], T_LONG, 255, 0, default_location(d));   /* the timing analyzer's array */
    PAR(d, delay_slot(n)) = file_key(text, "delay", v, sizeof v) ? atoi(v) : 1000;
    PAR(d, status_slot(n)) = 0;
    table_update(d, n);
    free(text);
    return 0;
}

/* ------------------------------------------------------------------ bootloader control process */

/* While a control process (process file key "bootloader=<data number>") runs, it answers through
   that data array as the library's BootloaderT121 reads it.  Words 1..10: state, end of the files
   in bytes, version, magic flag, progress (bytes written), sector size, flash size, table entries,
   table start, flash present.  From the table start on the array mirrors the flash word by word:
   the table (128 words an entry: +0 active, +2 length) in the first sector, the files after it. */
enum { BL_IDLE = 1, BL_WRITE, BL_READINFO, BL_READALL, BL_DISABLE, BL_ENABLE, BL_DETECT, BL_FLASH_ERROR = -1, BL_VALUE_ERROR = -2 };

static void loader_start(Device *d, Proc *p)
{
    Data *a = &d->data[p->bl.data];
    if (!a->iv || a->size < 10) return;
    int64_t w[] = {BL_IDLE, 0, p->bl.version, p->bl.magic, 0, p->bl.sector, d->flash_size, p->bl.entries, p->bl.table, d->flash_size > 0};
    memcpy(&a->iv[1], w, sizeof w);
}

/* Carries out the state word the host wrote, then reports Idle or an error state. */
static void loader_command(Device *d, Proc *p, Data *a)
{
    int64_t *w = a->iv, t = p->bl.table;
    int words = d->flash_size / 4, st = (int)w[1];
    if (words > a->size - t + 1) words = (int)(a->size - t + 1);
    if (st == BL_IDLE || st < 0) return;
    if (st == BL_DETECT) w[10] = d->flash_size > 0;
    else if (!d->flash || words <= 0) { w[1] = BL_FLASH_ERROR; return; }
    else if (st == BL_WRITE) {
        if (w[2] < p->bl.sector || w[2] > 4L * words) { w[1] = BL_VALUE_ERROR; return; }
        for (int k = 0; k < w[2] / 4; k++) d->flash[k] = (int32_t)w[t + k];
        w[5] = w[2];
    } else if (st == BL_READINFO || st == BL_READALL) {
        int n = st == BL_READALL ? words : p->bl.sector / 4 < words ? p->bl.sector / 4 : words;
        for (int k = 0; k < n; k++) w[t + k] = d->flash[k];
    } else if (st == BL_ENABLE || st == BL_DISABLE) {
        for (int e = 0; e < p->bl.entries && e * 128 + 2 < words; e++)
            d->flash[e * 128] = st == BL_ENABLE && d->flash[e * 128 + 2] > 0;
    } else { w[1] = BL_VALUE_ERROR; return; }
    w[1] = BL_IDLE;
}

/* After the host wrote into data array nr: a running control process of that array answers. */
static void loader_answer(int dev, int nr)
{
    Device *d = dev_find(dev, NULL);
    for (int n = 1; d && n < NPROC; n++)
        if (d->proc[n].loaded && d->proc[n].bl.data == nr && PAR(d, status_slot(n)) == 1 && d->data[nr].iv)
            loader_command(d, &d->proc[n], &d->data[nr]);
}

/* A process compiled with the stack test reports its used stack when it stops. */
static void proc_stop(Device *d, int n)
{
    if (PAR(d, status_slot(n)) == 1 && d->proc[n].stacktest && is_t12(d)) PAR(d, USED_STACK_SLOT + n) = d->proc[n].stackuse;
    PAR(d, status_slot(n)) = 0;
}

static int proc_op(int n, int dev, int op)
{
    int err = 0;
    Device *d = dev_booted(dev, &err);
    if (!d) return err;
    if (n < 1 || n >= NPROC) return E_PROC_NUMBER;
    Proc *p = &d->proc[n];
    if (!p->loaded) return E_PROC_NOT_LOADED;
    if (op == 2) {                      /* clear: only a stopped process can be removed */
        if (PAR(d, status_slot(n))) return E_PROC_RUNNING;
        p->loaded = 0;
    } else if (op == 1) {
        if (p->bl.data && PAR(d, status_slot(n)) != 1) loader_start(d, p);
        PAR(d, status_slot(n)) = 1;
    } else proc_stop(d, n);
    table_update(d, n);
    return 0;
}

/* ------------------------------------------------------------------ error texts */

static int error_text(int code, char *buf, int len)
{
    const char *t = NULL;
    int de = language == 2 || (language == 0 && getenv("LANG") && !strncmp(getenv("LANG"), "de", 2));
    for (size_t i = 0; i < sizeof texts / sizeof texts[0]; i++)
        if (texts[i].code == code) t = de ? texts[i].de : texts[i].en;
    if (!t) return -1;
    int n = (int)strlen(t);
    if (buf && len > 0) {
        int c = n < len - 1 ? n : len - 1;
        memcpy(buf, t, c);
        buf[c] = 0;
    }
    return n;
}

/* ------------------------------------------------------------------ exports: AlreVia (e_*) and shared */

#define BEGIN pthread_mutex_lock(&lock)
#define RET(v) do { __typeof__(v) r_ = (v); pthread_mutex_unlock(&lock); return r_; } while (0)
#define SETERR(e) do { last_error = (e); if (err) *err = last_error; } while (0)

EXPORT int Get_Version(void) { return DLL_VERSION; }
EXPORT void SanitizeFloatingPointValues(int flag) { sanitize_flag = flag != 0; }
EXPORT int Get_Referenz_Count(void) { int n = 0; BEGIN; configure(); for (Device *d = devices; d; d = d->next) n++; RET(n); }

EXPORT short e_ADTest_Version(short dev, short msg, int *err)
{
    (void)msg; int e = 0; BEGIN;
    Device *d = dev_find(dev, &e);
    SETERR(e);
    RET((short)(!d ? 3 : d->booted ? 0 : 1));
}

EXPORT int e_ADboot(char *file, short dev, int size, short msg, int *err)
{
    (void)size; (void)msg; int e; BEGIN;
    int r = do_boot(file, dev, &e);
    SETERR(e); RET(r);
}

EXPORT int e_AD_Memory(short dev, int *err) { int e = 0; BEGIN; Device *d = dev_booted(dev, &e); SETERR(e); RET(d ? d->mem_free[0] : 0); }

EXPORT int e_AD_Memory_all(short type, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e);
    if (d && (type < 0 || type > 6)) e = E_MEMTYPE;
    SETERR(e); RET(d && !e ? d->mem_free[type] : 0);
}

EXPORT short e_AD_Workload(short prio, short dev, int *err)
{
    (void)prio; int e = 0; BEGIN;
    dev_booted(dev, &e);
    SETERR(e); RET((short)0);    /* no process code runs on the stand-in */
}

EXPORT int e_Adwin_Test_Transputer(int *proc, int *card, int *version, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e);
    if (d) { *proc = d->cpu; *card = d->card; *version = d->btlversion; }
    SETERR(e); RET(d ? 1 : 0);
}

EXPORT short e_Set_ADBPar(short n, int v, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e);
    if (d) { PAR(d, n) = v; for (int p = 1; p < NPROC; p++) if (n == delay_slot(p)) table_update(d, p); }
    /* the named process ends its pass: it stops, reports its used stack and clears the request */
    if (d && n == STACK_REQUEST_SLOT && is_t12(d) && v > 0 && v < NPROC && d->proc[v].loaded && d->proc[v].stacktest) {
        proc_stop(d, v);
        table_update(d, v);
        PAR(d, n) = 0;
    }
    SETERR(e); RET((short)(e ? -1 : 0));
}
EXPORT short e_Set_ADBFPar(short n, float v, short dev, int *err)
{ int e = 0; BEGIN; Device *d = dev_booted(dev, &e); if (d) FPAR(d, n) = v; SETERR(e); RET((short)(e ? -1 : 0)); }
EXPORT short e_Set_ADBFPar_Double(short n, double v, short dev, int *err)
{ int e = 0; BEGIN; Device *d = dev_booted(dev, &e); if (d) FPAR(d, n) = v; SETERR(e); RET((short)(e ? -1 : 0)); }
EXPORT int e_Get_ADBPar(short n, short dev, int *err)
{ int e = 0; BEGIN; Device *d = dev_booted(dev, &e); SETERR(e); RET(d ? PAR(d, n) : 0); }
EXPORT float e_Get_ADBFPar(short n, short dev, int *err)
{ int e = 0; BEGIN; Device *d = dev_booted(dev, &e); SETERR(e); RET(d ? (float)clean(d, FPAR(d, n)) : 0.0f); }
EXPORT double e_Get_ADBFPar_Double(short n, short dev, int *err)
{ int e = 0; BEGIN; Device *d = dev_booted(dev, &e); SETERR(e); RET(d ? clean(d, FPAR(d, n)) : 0.0); }

EXPORT short e_Get_ADBPar_All(short start, short count, int *arr, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e);
    for (int i = 0; d && i < count; i++) arr[i] = PAR(d, start + i);
    SETERR(e); RET((short)(e ? -1 : 0));
}
EXPORT short e_Get_ADBFPar_All(short start, short count, float *arr, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e);
    for (int i = 0; d && i < count; i++) arr[i] = (float)clean(d, FPAR(d, start + i));
    SETERR(e); RET((short)(e ? -1 : 0));
}
EXPORT short e_Get_ADBFPar_All_Double(short start, short count, double *arr, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e);
    for (int i = 0; d && i < count; i++) arr[i] = clean(d, FPAR(d, start + i));
    SETERR(e); RET((short)(e ? -1 : 0));
}

/* Shared: list (or NULL) and count in/out. */
EXPORT short Get_Known_Deviceno(short *list, int *count)
{
    BEGIN; configure();
    int n = 0, max = list ? *count : 0;
    for (Device *d = devices; d; d = d->next) { if (list && n < max) list[n] = (short)d->no; n++; }
    *count = n;
    RET((short)0);
}

EXPORT int ADGetErrorText(int code, char *buf, int len) { BEGIN; RET(error_text(code, buf, len)); }
EXPORT int ADSetLanguage(int lang) { language = lang; return 0; }
EXPORT int ADGetErrorCode(void) { return last_error; }

EXPORT short e_ADBload(char *file, short dev, short msg, int *err)
{
    (void)msg; int e; BEGIN;
    do_load(file, dev, &e);
    SETERR(e); RET((short)(e ? -1 : 0));
}
EXPORT short e_ADB_Start(short n, short dev, int *err) { BEGIN; int e = proc_op(n, dev, 1); SETERR(e); RET((short)(e ? -1 : 0)); }
EXPORT short e_ADB_Stop(short n, short dev, int *err) { BEGIN; int e = proc_op(n, dev, 0); SETERR(e); RET((short)(e ? -1 : 0)); }
EXPORT short e_Clear_Process(short n, short dev, int *err) { BEGIN; int e = proc_op(n, dev, 2); SETERR(e); RET((short)(e ? -1 : 0)); }

/* Shared: size counts index 0, so the array gets size - 1 usable elements. */
EXPORT int int_e_CreateData(short nr, short fifo, int size, short location, short type, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e);
    if (d && (nr < 1 || nr >= NDATA)) e = E_DATA_NUMBER;
    else if (d && (type < T_INT8 || type > T_STRING || size < 2 || (fifo && type == T_STRING))) e = E_TYPE;
    else if (d && d->data[nr].type && (d->data[nr].type != type || d->data[nr].size != size - 1 || d->data[nr].fifo != (fifo != 0)))
        e = E_DATA_DECLARED;
    else if (d && d->data[nr].type) ;     /* the same declaration again: the array keeps its values */
    else if (d) {
        int loc = location >= 0 && location < 7 ? location : default_location(d);
        data_declare(&d->data[nr], type, size - 1, fifo != 0, loc);
        d->mem_free[loc] -= mem_words(type, size - 1);
    }
    SETERR(e); RET(e ? -1 : 0);
}

EXPORT int e_GetDataLength(short nr, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e);
    if (d && (nr < 1 || nr >= NDATA)) e = E_DATA_NUMBER;
    SETERR(e); RET(d && !e ? d->data[nr].size : 0);     /* 0: not declared */
}
EXPORT int e_Ist_Data_Fifo(short nr, short dev, int *err)
{ int e = 0; BEGIN; Device *d = dev_booted(dev, &e); Data *a = d ? data_get(d, nr, &e) : NULL; SETERR(e); RET(a ? a->fifo : 0); }
EXPORT short e_GetDataTyp(short nr, short dev, int *err)
{ int e = 0; BEGIN; Device *d = dev_booted(dev, &e); Data *a = d ? data_get(d, nr, &e) : NULL; SETERR(e); RET((short)(a ? a->type : 0)); }

EXPORT short e_Get_Data(void *arr, short xt, short nr, int start, int count, short dev, int *err)
{ BEGIN; int e = data_transfer(arr, xt, nr, start, count, dev, 0); SETERR(e); RET((short)(e ? -1 : 0)); }
EXPORT short e_Set_Data(void *arr, short xt, short nr, int start, int count, short dev, int *err)
{ BEGIN; int e = data_transfer(arr, xt, nr, start, count, dev, 1); if (!e && start <= 1) loader_answer(dev, nr); SETERR(e); RET((short)(e ? -1 : 0)); }
EXPORT short e_Get_Fifo(void *arr, short xt, short nr, int count, short dev, int *err)
{ BEGIN; int e = fifo_transfer(arr, xt, nr, count, dev, 0); SETERR(e); RET((short)(e ? -1 : 0)); }
EXPORT short e_Set_Fifo(void *arr, short xt, short nr, int count, short dev, int *err)
{ BEGIN; int e = fifo_transfer(arr, xt, nr, count, dev, 1); SETERR(e); RET((short)(e ? -1 : 0)); }

EXPORT int e_Get_Fifo_Count(short nr, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e); Data *a = d ? data_get(d, nr, &e) : NULL;
    if (a && !a->fifo) e = E_NOT_FIFO;
    SETERR(e); RET(a && !e ? a->count : 0);
}
EXPORT int e_Get_Fifo_Empty(short nr, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e); Data *a = d ? data_get(d, nr, &e) : NULL;
    if (a && !a->fifo) e = E_NOT_FIFO;
    SETERR(e); RET(a && !e ? a->size - a->count : 0);
}
EXPORT short e_Clear_Fifo(short nr, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e); Data *a = d ? data_get(d, nr, &e) : NULL;
    if (a && !a->fifo) e = E_NOT_FIFO;
    if (a && !e) a->head = a->count = 0;
    SETERR(e); RET((short)(e ? -1 : 0));
}

/* Copies at most count - 1 characters and the terminator; returns the number copied. */
EXPORT short e_Get_Data_String(char *buf, int count, int nr, short dev, int *err)
{
    int e = 0, n = 0; BEGIN;
    Device *d = dev_booted(dev, &e); Data *a = d ? data_get(d, nr, &e) : NULL;
    if (a && a->type != T_STRING) e = E_TYPE;
    if (a && !e && count > 0) {
        n = (int)strlen(a->sv);
        if (n > count - 1) n = count - 1;
        memcpy(buf, a->sv, n); buf[n] = 0;
    }
    SETERR(e); RET((short)(e ? -1 : n));
}
EXPORT short e_Set_Data_String(char *s, int nr, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e); Data *a = d ? data_get(d, nr, &e) : NULL;
    if (a && a->type != T_STRING) e = E_TYPE;
    else if (a && (int)strlen(s) > a->size) e = E_DATA_SMALL;
    else if (a) strcpy(a->sv, s);
    SETERR(e); RET((short)(e ? -1 : 0));
}
EXPORT int e_Get_Data_String_Length(short nr, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e); Data *a = d ? data_get(d, nr, &e) : NULL;
    SETERR(e); RET(a && a->type == T_STRING ? (int)strlen(a->sv) : -1);
}

/* Files are little-endian binary values in the array's own element type. */
static int elem_xfer(int type) { return type == T_SINGLE ? 5 : type == T_DOUBLE ? 6 : type == T_INT64 ? 7 : type == T_INT16 ? 1 : type == T_INT8 ? 10 : 2; }
static int xfer_size(int xt) { return xt == 10 ? 1 : xt == 1 ? 2 : xt == 6 || xt == 7 ? 8 : 4; }

EXPORT short e_SaveFast(char *file, short nr, int start, int count, short mode, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e); Data *a = d ? data_get(d, nr, &e) : NULL;
    if (a && (a->type == T_STRING)) e = E_TYPE;
    else if (a && (start < 1 || count < 0 || (long)start + count - 1 > a->size)) e = E_DATA_SMALL;
    else if (a) {
        FILE *f = open_path(file, mode == 1 ? "ab" : "wb");
        if (!f) e = E_FILE_WRITE;
        else {
            int xt = elem_xfer(a->type); char v[8];
            for (int k = 0; k < count; k++) { get_elem(d, a, start + k, v, 0, xt); fwrite(v, xfer_size(xt), 1, f); }
            fclose(f);
        }
    }
    SETERR(e); RET((short)(e ? -1 : 0));
}
EXPORT short SaveFast(char *file, short nr, int start, int count, short mode, short dev)
{ int e; return e_SaveFast(file, nr, start, count, mode, dev, &e); }

EXPORT short File2Data(char *file, short xt, short nr, int start, short dev)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e); Data *a = d ? data_get(d, nr, &e) : NULL;
    if (a && (a->type == T_STRING || !xfer_ok(xt))) e = E_TYPE;
    else if (a && start < 1) e = E_DATA_SMALL;
    else if (a) {
        FILE *f = open_path(file, "rb");
        if (!f) e = E_FILE_READ;
        else {
            char v[8]; int i = start;
            while (fread(v, xfer_size(xt), 1, f) == 1) {
                if (i > a->size) { e = E_DATA_SMALL; break; }
                put_elem(d, a, i++, v, 0, xt);
            }
            fclose(f);
        }
    }
    last_error = e;
    RET((short)e);
}

EXPORT short e_Get_Memory_dsp(int addr, int count, int *arr, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e);
    for (int i = 0; d && i < count; i++) arr[i] = mem_get(d, addr + i);
    SETERR(e); RET((short)(e ? -1 : 0));
}
EXPORT int e_Set_Value(int addr, unsigned char *bytes, int count, short dev, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e);
    for (int i = 0; d && i < count; i++) {
        uint32_t w = (uint32_t)mem_get(d, addr + i / 4);
        int sh = 8 * (i % 4);
        w = (w & ~(0xFFu << sh)) | ((uint32_t)bytes[i] << sh);
        mem_set(d, addr + i / 4, (int32_t)w);
    }
    SETERR(e); RET(e ? -1 : 0);
}
EXPORT short e_Set_Memory_t11(int addr, int value, short dev, int *err)
{ int e = 0; BEGIN; Device *d = dev_booted(dev, &e); if (d) mem_set(d, addr, value); SETERR(e); RET((short)(e ? -1 : 0)); }

/* Shared: 0 link, 1 USB, 2 TCP/IP; -1 for a device that is not in the settings. */
EXPORT int ADGetConnectionTyp(short dev) { BEGIN; Device *d = dev_find(dev, NULL); RET(d ? d->conn : -1); }

EXPORT short e_get_dev_id(short dev, int *info, int *err)
{
    int e = 0; BEGIN;
    Device *d = dev_find(dev, &e);
    if (d) {
        memset(info, 0, 5 * sizeof(int));
        info[0] = d->conn == 2 ? d->mac_hi : d->serial;
        info[1] = d->mac_lo;
        info[2] = d->ip;
    }
    SETERR(e); RET((short)(e ? -1 : 0));
}

/* Debug logging of the driver: the path is kept and reported back, nothing is logged. */
static char debug_path[1024]; static int debug_max, debug_on;
EXPORT int adwin_debug_mode_on(char *path, int max) { snprintf(debug_path, sizeof debug_path, "%s", path); debug_max = max; debug_on = 1; return 0; }
EXPORT void adwin_debug_mode_off(void) { debug_on = 0; }
EXPORT int get_adwin_debug_mode(char *path, int *len, int *max)
{
    int n = (int)strlen(debug_path) + 1;
    if (*len >= n) memcpy(path, debug_path, n);
    *len = n; *max = debug_max;
    return debug_on;
}

/* ------------------------------------------------------------------ exports: legacy set (ClassADwin) */

EXPORT int ADboot(char *file, short dev, int size, short msg) { int e; return e_ADboot(file, dev, size, msg, &e); }
EXPORT short ADBload(char *file, short dev, short msg) { int e; return e_ADBload(file, dev, msg, &e); }
EXPORT short ADTest_Version(short dev, short msg) { int e; return e_ADTest_Version(dev, msg, &e); }
EXPORT short ADProzessorTyp(short dev) { int p = 0, c, v, e; e_Adwin_Test_Transputer(&p, &c, &v, dev, &e); return (short)p; }
EXPORT int Adwin_Test_Transputer(int *proc, int *card, int *version, short dev)
{ int c = 0, v = 0, e; return e_Adwin_Test_Transputer(proc, card ? card : &c, version ? version : &v, dev, &e); }
EXPORT int ADKartenTyp(short dev) { int p, c = 0, v, e; e_Adwin_Test_Transputer(&p, &c, &v, dev, &e); return c; }
EXPORT short AD_Auslastung(short dev) { int e; return e_AD_Workload(0, dev, &e); }
EXPORT short AD_Workload(short prio, short dev) { int e; return e_AD_Workload(prio, dev, &e); }
EXPORT int AD_Memory(short dev) { int e; return e_AD_Memory(dev, &e); }
EXPORT int AD_Memory_all(short type, short dev) { int e; return e_AD_Memory_all(type, dev, &e); }
EXPORT int Get_ADBPar(short n, short dev) { int e; return e_Get_ADBPar(n, dev, &e); }
EXPORT short Set_ADBPar(short n, int v, short dev) { int e; return e_Set_ADBPar(n, v, dev, &e); }
EXPORT float Get_ADBFPar(short n, short dev) { int e; return e_Get_ADBFPar(n, dev, &e); }
EXPORT short Set_ADBFPar(short n, float v, short dev) { int e; return e_Set_ADBFPar(n, v, dev, &e); }
EXPORT short Set_ADBFPar_Double(short n, double v, short dev) { int e; return e_Set_ADBFPar_Double(n, v, dev, &e); }
EXPORT short Get_ADBPar_All(short s, short c, int *arr, short dev) { int e; return e_Get_ADBPar_All(s, c, arr, dev, &e); }
EXPORT short Get_ADBFPar_All(short s, short c, float *arr, short dev) { int e; return e_Get_ADBFPar_All(s, c, arr, dev, &e); }
EXPORT short Get_ADBFPar_All_Double(short s, short c, double *arr, short dev) { int e; return e_Get_ADBFPar_All_Double(s, c, arr, dev, &e); }
EXPORT short ADB_Start(short n, short dev) { int e; return e_ADB_Start(n, dev, &e); }
EXPORT short ADB_Stop(short n, short dev) { int e; return e_ADB_Stop(n, dev, &e); }
EXPORT short Clear_Process(short n, short dev) { int e; return e_Clear_Process(n, dev, &e); }
EXPORT int Get_Data_Length(short nr, short dev) { int e; return e_GetDataLength(nr, dev, &e); }
EXPORT int Get_Data_String_Length(short nr, short dev) { int e; return e_Get_Data_String_Length(nr, dev, &e); }
EXPORT short Get_Data_String(char *buf, int count, int nr, short dev) { int e; return e_Get_Data_String(buf, count, nr, dev, &e); }
EXPORT short Set_Data_String(char *s, int nr, short dev) { int e; return e_Set_Data_String(s, nr, dev, &e); }
EXPORT short Get_Data(void *arr, short xt, short nr, int start, int count, short dev) { int e; return e_Get_Data(arr, xt, nr, start, count, dev, &e); }
EXPORT short Set_Data(void *arr, short xt, short nr, int start, int count, short dev) { int e; return e_Set_Data(arr, xt, nr, start, count, dev, &e); }
/* The packed reads deliver the same values; a caller that hands a number instead of an
   address gets the type error instead of a write to that number. */
static short packed(void *arr, short xt, short nr, int start, int count, short dev)
{
    int e;
    if ((uintptr_t)arr < 0x10000) { last_error = E_TYPE; return -1; }
    return e_Get_Data(arr, xt, nr, start, count, dev, &e);
}
EXPORT short Get_Data_packedI(void *a, short t, short n, int s, int c, short d) { return packed(a, t, n, s, c, d); }
EXPORT short Get_Data_packedF(void *a, short t, short n, int s, int c, short d) { return packed(a, t, n, s, c, d); }
EXPORT short Get_Data_packedD(void *a, short t, short n, int s, int c, short d) { return packed(a, t, n, s, c, d); }
EXPORT short Get_Data_packedS(void *a, short t, short n, int s, int c, short d) { return packed(a, t, n, s, c, d); }
EXPORT short Get_Fifo(void *arr, short xt, short nr, int count, short dev) { int e; return e_Get_Fifo(arr, xt, nr, count, dev, &e); }
EXPORT short Set_Fifo(void *arr, short xt, short nr, int count, short dev) { int e; return e_Set_Fifo(arr, xt, nr, count, dev, &e); }
EXPORT int Get_Fifo_Count(short nr, short dev) { int e; return e_Get_Fifo_Count(nr, dev, &e); }
EXPORT int Get_Fifo_Empty(short nr, short dev) { int e; return e_Get_Fifo_Empty(nr, dev, &e); }
EXPORT short Clear_Fifo(short nr, short dev) { int e; return e_Clear_Fifo(nr, dev, &e); }
EXPORT short Get_Memory_dsp(int addr, int count, int *arr, short dev) { int e; return e_Get_Memory_dsp(addr, count, arr, dev, &e); }

/* Sets every element of a data array (or a FIFO) back to zero. */
EXPORT short Clear_Data(short nr, short dev)
{
    int e = 0; BEGIN;
    Device *d = dev_booted(dev, &e); Data *a = d ? data_get(d, nr, &e) : NULL;
    if (a) {
        if (a->sv) memset(a->sv, 0, a->size + 1);
        if (a->iv) memset(a->iv, 0, (a->size + 1) * sizeof(int64_t));
        if (a->fv) memset(a->fv, 0, (a->size + 1) * sizeof(double));
        a->head = a->count = 0;
    }
    last_error = e;
    RET((short)(e ? -1 : 0));
}

/* Inputs and outputs: the stand-in has no wiring, so the inputs read 0 V (mid-scale 32768 of
   a 16-bit converter) and no digital input is set; outputs keep what was written. */
EXPORT int Get_ADC(short ch, short dev) { int e = 0; BEGIN; dev_booted(dev, &e); last_error = e; (void)ch; RET(e ? 0 : 32768); }
EXPORT short Set_DAC(short ch, int v, short dev)
{ int e = 0; BEGIN; Device *d = dev_booted(dev, &e); if (d && ch >= 0 && ch < 64) d->dac[ch] = v; last_error = e; RET((short)(e ? -1 : 0)); }
EXPORT short Set_Digout(int v, short dev) { int e = 0; BEGIN; Device *d = dev_booted(dev, &e); if (d) d->digout = v; last_error = e; RET((short)(e ? -1 : 0)); }
EXPORT short Set_DigoutX(int v, short dev) { return Set_Digout(v, dev); }
EXPORT int Get_Digout(short dev) { int e = 0; BEGIN; Device *d = dev_booted(dev, &e); last_error = e; RET(d ? d->digout : 0); }
EXPORT int Get_DigoutX(short dev) { return Get_Digout(dev); }
EXPORT int Get_Digin(short dev) { int e = 0; BEGIN; dev_booted(dev, &e); last_error = e; RET(0); }
EXPORT int Get_DiginX(short dev) { return Get_Digin(dev); }

EXPORT short AD_Net_Connect(char *prot, char *addr, char *ep, char *pw, short msg)
{ (void)prot; (void)addr; (void)ep; (void)pw; (void)msg; last_error = E_NET; return -1; }
EXPORT short AD_Net_Disconnect(void) { last_error = 0; return 0; }

/* The folder of the boot files: ADWIN_BTL, else the folder of this library.  len comes back
   as the length including the terminator. */
EXPORT short Get_Btl_Directory(char *path, int *len)
{
    char dir[4096] = "";
    const char *env = getenv("ADWIN_BTL");
    Dl_info info;
    if (env && *env) snprintf(dir, sizeof dir, "%s", env);
    else if (dladdr((void *)Get_Btl_Directory, &info) && info.dli_fname) {
        snprintf(dir, sizeof dir, "%s", info.dli_fname);
        char *s = strrchr(dir, '/'); if (s) *s = 0; else strcpy(dir, ".");
    }
    int n = (int)strlen(dir) + 1;
    if (*len >= n) memcpy(path, dir, n);
    *len = n; last_error = 0;
    return 0;
}

/* Describes how a device is connected: value = connection type, text = "USB", "TCP/IP a.b.c.d" or "Link". */
EXPORT int AD_Get_Device_Port(int *value, char *text, int *len, int dev)
{
    int e = 0; BEGIN;
    Device *d = dev_find(dev, &e);
    char t[64] = "";
    if (d) {
        *value = d->conn;
        if (d->conn == 2) snprintf(t, sizeof t, "TCP/IP %d.%d.%d.%d", d->ip & 255, (d->ip >> 8) & 255, (d->ip >> 16) & 255, (d->ip >> 24) & 255);
        else snprintf(t, sizeof t, "%s", d->conn == 1 ? "USB" : "Link");
        int n = (int)strlen(t) + 1;
        if (*len >= n) memcpy(text, t, n);
        *len = n;
    }
    last_error = e;
    RET(e ? -1 : 0);
}
