/*
 * Stand-in for Windows' hid.dll, setupapi.dll, user32.dll and kernel32.dll, with the two
 * converter boards plugged in behind it, so that the two panels run under Mono on Linux.
 * It is not part of the programs: it holds exactly the functions that their Declare statements
 * call. Each board sits behind a pseudo-terminal that carries one 65-byte report per read and
 * write; the programs open it through Mono's own file layer, so that their FileStream takes it.
 * Built and loaded by stubs/mono.sh.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <pthread.h>
#include <pty.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <termios.h>
#include <unistd.h>

typedef struct { uint32_t a; uint16_t b, c; uint8_t d[8]; } GUID;
static const GUID HidGuid = {0x4D1E55B2, 0xF16F, 0x11CF, {0x88, 0xCB, 0x00, 0x11, 0x11, 0x00, 0x00, 0x30}};

#define REPORT 65          /* report ID 0 and 64 data bytes, both ways */
#define VIN 12000          /* both boards' input, mV */
#define DUTY_MAX 1023      /* the buck converter's full PWM duty */
#define LOAD 10            /* the buck-boost converter's resistive load, ohms */
#define WM_DEVICECHANGE 0x219
#define DBT_DEVICEARRIVAL 0x8000
#define DBT_DEVICEREMOVECOMPLETE 0x8004

typedef struct {
    uint16_t pid, ident;   /* product ID; identity word: part in bits 15-4, revision in 3-0 */
    const char *product, *serial;
    uint16_t power_on[9];  /* settings at power-on */
    uint16_t word[9];      /* 0x0003: the nine settings; 0x0004: current and voltage setting */
    uint8_t mode;          /* 0x0003: operating mode; 0x0004: enable flag, 0x55 on, 0xAA off */
    int master, slave;     /* the board's end and a held slave end; -1 while off the bus */
    char path[64];         /* the slave's name, which is the board's device path */
} Board;

static Board boards[2] = {
    {0x0003, 0x4762, "Digital Buck Converter", "0003-01", {50, 0, 1000, 10000, 1000, 5000, 100, 10, 0}},
    {0x0004, 0x4721, "Digital Buck-Boost Converter", "0004-01", {0}},
};
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static void *windows[16], *domains[16];  /* windows registered for device notifications, and their application domains */

/* Mono's embedding API, exported by the mono executable that loaded this library. */
static void *mono(const char *name) { return dlsym(RTLD_DEFAULT, name); }
#define CALL(type, name) ((type)mono(#name))

/* Runs the named method of klass on obj (NULL for a static method), with args. */
static void *invoke(void *klass, void *obj, const char *method, void **args)
{
    void *desc = CALL(void *(*)(const char *, int), mono_method_desc_new)(method, 1);
    void *m = CALL(void *(*)(void *, void *), mono_method_desc_search_in_class)(desc, klass);
    void *exc = NULL;
    CALL(void (*)(void *), mono_method_desc_free)(desc);
    void *result = CALL(void *(*)(void *, void *, void **, void **), mono_runtime_invoke)(m, obj, args, &exc);
    return exc ? NULL : result;
}

/* Posts WM_DEVICECHANGE with a device-interface broadcast naming path to every registered window. */
static void notify(int event, const char *path)
{
    /* The form reads the broadcast after this returns, so it is never freed. */
    uint8_t *broadcast = calloc(1, 28 + strlen(path) + 1);
    *(int32_t *)broadcast = 28 + (int32_t)strlen(path) + 1;
    *(int32_t *)(broadcast + 4) = 5;  /* DBT_DEVTYP_DEVICEINTERFACE */
    memcpy(broadcast + 12, &HidGuid, sizeof HidGuid);
    strcpy((char *)broadcast + 28, path);
    int32_t message = WM_DEVICECHANGE;
    intptr_t wparam = event, lparam = (intptr_t)broadcast;
    for (int i = 0; i < 16; i++) {
        pthread_mutex_lock(&lock);
        void *window = windows[i], *domain = domains[i];
        pthread_mutex_unlock(&lock);
        if (!window)
            continue;
        void *thread = CALL(void *(*)(void *), mono_thread_attach)(domain);
        void *image = CALL(void *(*)(const char *), mono_image_loaded)("System.Windows.Forms");
        void *xplatui = CALL(void *(*)(void *, const char *, const char *), mono_class_from_name)(image, "System.Windows.Forms", "XplatUI");
        void *args[] = {&window, &message, &wparam, &lparam};
        invoke(xplatui, NULL, "System.Windows.Forms.XplatUI:PostMessage(intptr,System.Windows.Forms.Msg,intptr,intptr)", args);
        /* Posting only queues the message: wake the window's thread, which may be waiting on
           its X connection, as Windows wakes a thread for a posted message. */
        void *driver = NULL;
        CALL(void (*)(void *, void *, void *), mono_field_static_get_value)(
            CALL(void *(*)(void *, void *), mono_class_vtable)(domain, xplatui),
            CALL(void *(*)(void *, const char *), mono_class_get_field_from_name)(xplatui, "driver"), &driver);
        invoke(CALL(void *(*)(void *), mono_object_get_class)(driver), driver, "System.Windows.Forms.XplatUIX11:WakeupMain()", NULL);
        CALL(void (*)(void *), mono_thread_detach)(thread);
    }
}

static void put(uint8_t *report, int at, int value) { report[at] = (uint8_t)(value >> 8); report[at + 1] = (uint8_t)value; }

/* Builds the input report that answers every output report, from the stored settings. */
static void answer(Board *b, uint8_t *in)
{
    memset(in, 0, REPORT);
    put(in, 1, b->ident);
    if (b->pid == 0x0003) {
        for (int i = 0; i < 9; i++)
            put(in, 3 + 2 * i, b->word[i]);
        int duty = b->word[5] * DUTY_MAX / VIN;  /* VSet x PWMDutyMax / VIn */
        if (duty > DUTY_MAX)
            duty = DUTY_MAX;
        put(in, 21, duty);
        put(in, 23, 5000);                   /* Vdd */
        put(in, 25, VIN);
        put(in, 27, duty * VIN / DUTY_MAX);  /* VRef: the output that the duty gives */
        put(in, 29, DUTY_MAX);
        in[31] = b->mode;
    } else {
        int vout = 0, iout = 0;
        if (b->mode == 0x55) {
            vout = b->word[1] < b->word[0] * LOAD ? b->word[1] : b->word[0] * LOAD;
            iout = vout / LOAD;
        }
        put(in, 3, b->word[0]);
        put(in, 5, b->word[1]);
        put(in, 7, vout * iout / VIN);  /* input current of a lossless converter */
        put(in, 9, iout);
        put(in, 11, vout);
    }
}

static void *serve(void *arg);

/* Powers the board on and plugs it into the bus behind a new pseudo-terminal. */
static void plug(Board *b)
{
    struct termios raw;
    cfmakeraw(&raw);
    raw.c_cc[VMIN] = 1;
    raw.c_cc[VTIME] = 0;
    memcpy(b->word, b->power_on, sizeof b->word);
    b->mode = b->pid == 0x0003 ? 0 : 0xAA;
    pthread_mutex_lock(&lock);
    openpty(&b->master, &b->slave, b->path, &raw, NULL);
    pthread_mutex_unlock(&lock);
    pthread_t thread;
    pthread_create(&thread, NULL, serve, b);
    pthread_detach(thread);
}

static void *serve(void *arg)
{
    Board *b = arg;
    uint8_t out[REPORT], in[REPORT];
    for (;;) {
        for (ssize_t got = 0, n; got < REPORT; got += n > 0 ? n : 0)
            if ((n = read(b->master, out + got, REPORT - got)) == 0 || (n < 0 && errno != EINTR))
                return NULL;
        int command = out[1] << 8 | out[2];
        if (b->pid == 0x0003 && command == 0xAAAA) {
            for (int i = 0; i < 9; i++)
                b->word[i] = out[3 + 2 * i] << 8 | out[4 + 2 * i];
            b->mode = out[31];
        } else if (b->pid == 0x0004 && command == 0x55AA) {
            b->word[0] = out[3] << 8 | out[4];
            b->word[1] = out[5] << 8 | out[6];
            b->mode = out[7];
        }
        answer(b, in);
        /* The answer comes on the board's next poll of its interrupt endpoint, 20 ms on. This
           also keeps a panel's first reply from reaching the form before Mono has shown it. */
        usleep(20000);
        for (ssize_t sent = 0, n; sent < REPORT; sent += n > 0 ? n : 0)
            if ((n = write(b->master, in + sent, REPORT - sent)) < 0 && errno != EINTR)
                return NULL;
        if (command == 0xAA55 || command == 0xAA64) {
            /* Reset or bootloader: once the answer is read, the board leaves the bus, then
               comes back as the converter in its power-on state, a moment later after a
               reset, and after a few seconds in the bootloader, with nothing to program. */
            usleep(200000);
            char path[64];
            pthread_mutex_lock(&lock);
            strcpy(path, b->path);
            close(b->master);
            close(b->slave);
            b->master = b->slave = -1;
            b->path[0] = 0;
            pthread_mutex_unlock(&lock);
            notify(DBT_DEVICEREMOVECOMPLETE, path);
            usleep(command == 0xAA55 ? 300000 : 4000000);
            plug(b);
            notify(DBT_DEVICEARRIVAL, b->path);
            return NULL;
        }
    }
}

static void power_up(void) { plug(&boards[0]); plug(&boards[1]); }
static void start(void)
{
    static pthread_once_t once = PTHREAD_ONCE_INIT;
    pthread_once(&once, power_up);
}

/* The present board whose device path is path. */
static Board *board_at(const char *path)
{
    Board *found = NULL;
    start();
    pthread_mutex_lock(&lock);
    for (int i = 0; i < 2; i++)
        if (path && boards[i].path[0] && strcmp(boards[i].path, path) == 0)
            found = &boards[i];
    pthread_mutex_unlock(&lock);
    return found;
}

/* The present board whose pseudo-terminal the handle has open. */
static Board *board_of(intptr_t handle)
{
    char path[64];
    return ttyname_r((int)handle, path, sizeof path) == 0 ? board_at(path) : NULL;
}

/* kernel32.dll */

int AllocConsole(void) { return 0; }  /* the process already has its terminal or pipes */

intptr_t CreateFile(const char *path, uint32_t access, uint32_t share, void *security, uint32_t disposition, uint32_t flags, void *template)
{
    if (!board_at(path))
        return -1;
    /* System.IO.MonoIO.Open(path, FileMode.Open, access, share, FileOptions.None, error) */
    void *domain = CALL(void *(*)(void), mono_domain_get)();
    int32_t mode = 3, file_access = (access & 0x80000000u ? 1 : 0) | (access & 0x40000000u ? 2 : 0), options = 0, error = 0;
    int32_t file_share = share & 3;
    if (!file_access)
        file_access = 1;  /* a query-only open */
    void *args[] = {CALL(void *(*)(void *, const char *), mono_string_new)(domain, path), &mode, &file_access, &file_share, &options, &error};
    void *monoio = CALL(void *(*)(void *, const char *, const char *), mono_class_from_name)(CALL(void *(*)(void), mono_get_corlib)(), "System.IO", "MonoIO");
    void *handle = invoke(monoio, NULL, "System.IO.MonoIO:Open(string,System.IO.FileMode,System.IO.FileAccess,System.IO.FileShare,System.IO.FileOptions,System.IO.MonoIOError&)", args);
    return handle ? *(intptr_t *)CALL(void *(*)(void *), mono_object_unbox)(handle) : -1;
}

/* hid.dll */

typedef struct { uint32_t Size; uint16_t VendorID, ProductID, VersionNumber; } HIDD_ATTRIBUTES;
typedef struct { uint16_t Usage, UsagePage, InputReportByteLength, OutputReportByteLength, rest[28]; } HIDP_CAPS;

void HidD_GetHidGuid(GUID *guid) { *guid = HidGuid; }

uint8_t HidD_GetAttributes(intptr_t handle, HIDD_ATTRIBUTES *attributes)
{
    Board *b = board_of(handle);
    if (!b)
        return 0;
    attributes->VendorID = 0x1234;
    attributes->ProductID = b->pid;
    attributes->VersionNumber = 0x0102;
    return 1;
}

static uint8_t string(intptr_t handle, int which, char *buffer, uint32_t length)
{
    Board *b = board_of(handle);
    if (!b)
        return 0;
    snprintf(buffer, length, "%s", which == 0 ? "Converter Stand-in" : which == 1 ? b->product : b->serial);
    return 1;
}
uint8_t HidD_GetManufacturerString(intptr_t handle, char *buffer, uint32_t length) { return string(handle, 0, buffer, length); }
uint8_t HidD_GetProductString(intptr_t handle, char *buffer, uint32_t length) { return string(handle, 1, buffer, length); }
uint8_t HidD_GetSerialNumberString(intptr_t handle, char *buffer, uint32_t length) { return string(handle, 2, buffer, length); }

uint8_t HidD_GetPreparsedData(intptr_t handle, HIDP_CAPS **preparsed)
{
    if (!board_of(handle))
        return 0;
    *preparsed = calloc(1, sizeof(HIDP_CAPS));
    (*preparsed)->Usage = 1;
    (*preparsed)->UsagePage = 0xFF00;  /* vendor-defined */
    (*preparsed)->InputReportByteLength = REPORT;
    (*preparsed)->OutputReportByteLength = REPORT;
    return 1;
}

int32_t HidP_GetCaps(HIDP_CAPS *preparsed, HIDP_CAPS *caps)
{
    *caps = *preparsed;
    return 0x00110000;  /* HIDP_STATUS_SUCCESS */
}

uint8_t HidD_FreePreparsedData(HIDP_CAPS *preparsed) { free(preparsed); return 1; }

uint8_t HidD_FlushQueue(intptr_t handle) { return board_of(handle) && tcflush((int)handle, TCIFLUSH) == 0; }

/* setupapi.dll: a device information set is a list of the device paths present when it was made. */

typedef struct { int count; char path[2][64]; } DeviceSet;
typedef struct { uint32_t cbSize; GUID InterfaceClassGuid; uint32_t Flags; intptr_t Reserved; } SP_DEVICE_INTERFACE_DATA;

DeviceSet *SetupDiGetClassDevs(const GUID *guid, void *enumerator, void *parent, uint32_t flags)
{
    DeviceSet *set = calloc(1, sizeof(DeviceSet));
    start();
    pthread_mutex_lock(&lock);
    for (int i = 0; i < 2; i++)
        if (memcmp(guid, &HidGuid, sizeof HidGuid) == 0 && boards[i].path[0])
            strcpy(set->path[set->count++], boards[i].path);
    pthread_mutex_unlock(&lock);
    return set;
}

int SetupDiEnumDeviceInterfaces(DeviceSet *set, void *info, const GUID *guid, uint32_t index, SP_DEVICE_INTERFACE_DATA *data)
{
    if (index >= (uint32_t)set->count)
        return 0;
    data->InterfaceClassGuid = *guid;
    data->Flags = 1;  /* SPINT_ACTIVE */
    data->Reserved = index;
    return 1;
}

int SetupDiGetDeviceInterfaceDetail(DeviceSet *set, SP_DEVICE_INTERFACE_DATA *data, char *detail, uint32_t size, uint32_t *required, void *info)
{
    const char *path = set->path[data->Reserved];
    uint32_t need = 4 + strlen(path) + 1;
    if (required)
        *required = need;
    if (!detail || size < need)
        return 0;
    strcpy(detail + 4, path);
    return 1;
}

int SetupDiDestroyDeviceInfoList(DeviceSet *set) { free(set); return 1; }

/* user32.dll */

intptr_t RegisterDeviceNotification(void *window, void *filter, uint32_t flags)
{
    start();
    pthread_mutex_lock(&lock);
    int i = 0;
    while (i < 16 && windows[i])
        i++;
    if (i < 16) {
        windows[i] = window;
        domains[i] = CALL(void *(*)(void), mono_domain_get)();
    }
    pthread_mutex_unlock(&lock);
    return i < 16 ? i + 1 : 0;
}

int UnregisterDeviceNotification(intptr_t handle)
{
    if (handle < 1 || handle > 16)
        return 0;
    pthread_mutex_lock(&lock);
    windows[handle - 1] = NULL;
    pthread_mutex_unlock(&lock);
    return 1;
}
