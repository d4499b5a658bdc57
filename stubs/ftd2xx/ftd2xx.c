/*
 * STAND-IN for the FTDI D2XX driver (ftd2xx.dll / libftd2xx.so), which can't be had here: there is no USB device.
 * It presents one simulated FTDI device and forwards its bytes to a TCP endpoint on this machine, where a simulator
 * (stubs/ReaderSim, or the programmer stand-in) plays the device behind the USB serial chip.
 *   FTD2XX_SIM_ADDR    127.0.0.1:PORT  the endpoint (only 127.0.0.0/8); unset: no device is listed
 *   FTD2XX_SIM_SERIAL  serial number   (default TMSIM001)
 *   FTD2XX_SIM_ID      VID<<16|PID     (default 0x0403A629)
 *   FTD2XX_SIM_DESC    description     (default "USB <-> Serial")
 *   FTD2XX_SIM_LOCID, FTD2XX_SIM_CHIPID
 * Settings calls are recorded and answer FT_OK; the EEPROM user area is kept in memory. Event notification can't
 * reach a .NET wait handle under Mono, so FT_SetEventNotification answers FT_NOT_SUPPORTED and the caller polls.
 * Build: gcc -shared -fPIC -O2 -o libftd2xx.so ftd2xx.c -lpthread
 */
#include <arpa/inet.h>
#include <poll.h>
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <sys/socket.h>
#include <unistd.h>

typedef uint32_t FT_STATUS;
enum { FT_OK = 0, FT_INVALID_HANDLE = 1, FT_DEVICE_NOT_FOUND = 2, FT_DEVICE_NOT_OPENED = 3, FT_IO_ERROR = 4,
       FT_INVALID_PARAMETER = 6, FT_NOT_SUPPORTED = 17, FT_OTHER_ERROR = 18 };

#define RING 65536
typedef struct {
    int open, fd;
    pthread_t reader;
    pthread_mutex_t lock;
    unsigned char ring[RING];
    uint32_t head, count;
    uint32_t baud, flow, latency, read_timeout, write_timeout, usb_in, deadman, pipe_retries, event_mask;
    unsigned char bits, stop, parity, dtr, rts;
    unsigned char eeprom[128];
} device_t;

static device_t dev = { .lock = PTHREAD_MUTEX_INITIALIZER, .latency = 16 };

static const char *env(const char *name, const char *fallback) {
    const char *v = getenv(name);
    return v && *v ? v : fallback;
}
static uint32_t env_u32(const char *name, uint32_t fallback) {
    const char *v = getenv(name);
    return v && *v ? (uint32_t)strtoul(v, NULL, 0) : fallback;
}
static int present(void) { return getenv("FTD2XX_SIM_ADDR") != NULL; }
static device_t *handle_ok(void *h) { return (h == &dev && dev.open) ? &dev : NULL; }
#define CHECK(h) device_t *d = handle_ok(h); if (!d) return FT_INVALID_HANDLE

static void *read_loop(void *arg) {
    (void)arg;
    unsigned char buf[4096];
    for (;;) {
        ssize_t n = recv(dev.fd, buf, sizeof buf, 0);
        if (n <= 0) break;
        pthread_mutex_lock(&dev.lock);
        for (ssize_t i = 0; i < n && dev.count < RING; i++, dev.count++)
            dev.ring[(dev.head + dev.count) % RING] = buf[i];
        pthread_mutex_unlock(&dev.lock);
    }
    return NULL;
}

FT_STATUS FT_CreateDeviceInfoList(uint32_t *num) { *num = present() ? 1 : 0; return FT_OK; }

FT_STATUS FT_GetDeviceInfoDetail(uint32_t index, uint32_t *flags, uint32_t *type, uint32_t *id, uint32_t *loc,
                                 char *serial, char *desc, void **handle) {
    if (!present() || index != 0) return FT_DEVICE_NOT_FOUND;
    if (flags) *flags = dev.open ? 1 : 0;
    if (type) *type = 5;
    if (id) *id = env_u32("FTD2XX_SIM_ID", 0x0403A629);
    if (loc) *loc = env_u32("FTD2XX_SIM_LOCID", 0x11);
    if (serial) { strncpy(serial, env("FTD2XX_SIM_SERIAL", "TMSIM001"), 15); serial[15] = 0; }
    if (desc) { strncpy(desc, env("FTD2XX_SIM_DESC", "USB <-> Serial"), 63); desc[63] = 0; }
    if (handle) *handle = dev.open ? &dev : NULL;
    return FT_OK;
}

FT_STATUS FT_OpenEx(void *arg, uint32_t how, void **handle) {
    *handle = NULL;
    if (!present()) return FT_DEVICE_NOT_FOUND;
    int match = (how == 1 && arg && strcmp((char *)arg, env("FTD2XX_SIM_SERIAL", "TMSIM001")) == 0)
             || (how == 2 && arg && strcmp((char *)arg, env("FTD2XX_SIM_DESC", "USB <-> Serial")) == 0)
             || (how == 4 && (uint32_t)(uintptr_t)arg == env_u32("FTD2XX_SIM_LOCID", 0x11));
    if (!match) return FT_DEVICE_NOT_FOUND;
    if (dev.open) return FT_DEVICE_NOT_OPENED;
    char host[64];
    strncpy(host, getenv("FTD2XX_SIM_ADDR"), sizeof host - 1);
    host[sizeof host - 1] = 0;
    char *colon = strrchr(host, ':');
    if (!colon) return FT_DEVICE_NOT_OPENED;
    *colon = 0;
    struct sockaddr_in sa = { .sin_family = AF_INET, .sin_port = htons((uint16_t)atoi(colon + 1)) };
    if (inet_pton(AF_INET, host, &sa.sin_addr) != 1 || (ntohl(sa.sin_addr.s_addr) >> 24) != 127) return FT_DEVICE_NOT_OPENED;
    int fd = socket(AF_INET, SOCK_STREAM, 0);
    if (fd < 0 || connect(fd, (struct sockaddr *)&sa, sizeof sa) != 0) { if (fd >= 0) close(fd); return FT_DEVICE_NOT_OPENED; }
    dev.fd = fd;
    dev.head = dev.count = 0;
    dev.open = 1;
    pthread_create(&dev.reader, NULL, read_loop, NULL);
    /* A device that talks as soon as it is opened has its first bytes queued by the time the host asks. */
    for (int i = 0; i < 20; i++) {
        pthread_mutex_lock(&dev.lock);
        uint32_t queued = dev.count;
        pthread_mutex_unlock(&dev.lock);
        if (queued) break;
        struct pollfd p = { .fd = fd, .events = POLLIN };
        if (poll(&p, 1, 10) > 0 && !(p.revents & POLLIN)) break;
    }
    *handle = &dev;
    return FT_OK;
}

FT_STATUS FT_Close(void *h) {
    CHECK(h);
    d->open = 0;
    shutdown(d->fd, SHUT_RDWR);
    pthread_join(d->reader, NULL);
    close(d->fd);
    return FT_OK;
}

FT_STATUS FT_Write(void *h, const unsigned char *buf, uint32_t n, uint32_t *written) {
    CHECK(h);
    uint32_t done = 0;
    while (done < n) {
        ssize_t k = send(d->fd, buf + done, n - done, MSG_NOSIGNAL);
        if (k <= 0) { *written = done; return FT_IO_ERROR; }
        done += (uint32_t)k;
    }
    *written = done;
    return FT_OK;
}

FT_STATUS FT_Read(void *h, unsigned char *buf, uint32_t n, uint32_t *got) {
    CHECK(h);
    pthread_mutex_lock(&d->lock);
    uint32_t k = n < d->count ? n : d->count;
    for (uint32_t i = 0; i < k; i++) buf[i] = d->ring[(d->head + i) % RING];
    d->head = (d->head + k) % RING;
    d->count -= k;
    pthread_mutex_unlock(&d->lock);
    *got = k;
    return FT_OK;
}

FT_STATUS FT_GetQueueStatus(void *h, uint32_t *rx) {
    CHECK(h);
    pthread_mutex_lock(&d->lock);
    *rx = d->count;
    pthread_mutex_unlock(&d->lock);
    return FT_OK;
}

FT_STATUS FT_GetStatus(void *h, uint32_t *rx, uint32_t *tx, uint32_t *events) {
    FT_STATUS s = FT_GetQueueStatus(h, rx);
    if (s == FT_OK) { *tx = 0; *events = 0; }
    return s;
}

FT_STATUS FT_Purge(void *h, uint32_t mask) {
    CHECK(h);
    if (mask & 1) { pthread_mutex_lock(&d->lock); d->head = d->count = 0; pthread_mutex_unlock(&d->lock); }
    return FT_OK;
}

FT_STATUS FT_SetEventNotification(void *h, uint32_t mask, void *event) {
    (void)event;
    CHECK(h);
    d->event_mask = mask;
    return FT_NOT_SUPPORTED;
}

FT_STATUS FT_GetEventStatus(void *h, uint32_t *events) { CHECK(h); *events = d->count ? 1 : 0; return FT_OK; }
FT_STATUS FT_SetBaudRate(void *h, uint32_t baud) { CHECK(h); if (!baud) return FT_INVALID_PARAMETER; d->baud = baud; return FT_OK; }
FT_STATUS FT_SetDataCharacteristics(void *h, unsigned char bits, unsigned char stop, unsigned char parity) {
    CHECK(h);
    if ((bits != 7 && bits != 8) || (stop != 0 && stop != 2) || parity > 4) return FT_INVALID_PARAMETER;
    d->bits = bits; d->stop = stop; d->parity = parity;
    return FT_OK;
}
FT_STATUS FT_SetFlowControl(void *h, uint16_t flow, unsigned char xon, unsigned char xoff) {
    (void)xon; (void)xoff; CHECK(h); d->flow = flow; return FT_OK;
}
FT_STATUS FT_SetTimeouts(void *h, uint32_t rd, uint32_t wr) { CHECK(h); d->read_timeout = rd; d->write_timeout = wr; return FT_OK; }
FT_STATUS FT_SetDtr(void *h) { CHECK(h); d->dtr = 1; return FT_OK; }
FT_STATUS FT_ClrDtr(void *h) { CHECK(h); d->dtr = 0; return FT_OK; }
FT_STATUS FT_SetRts(void *h) { CHECK(h); d->rts = 1; return FT_OK; }
FT_STATUS FT_ClrRts(void *h) { CHECK(h); d->rts = 0; return FT_OK; }
FT_STATUS FT_GetModemStatus(void *h, uint32_t *status) { CHECK(h); *status = 0x30; return FT_OK; }
FT_STATUS FT_GetDeviceInfo(void *h, uint32_t *type, uint32_t *id, char *serial, char *desc, void *dummy) {
    (void)dummy;
    CHECK(h);
    return FT_GetDeviceInfoDetail(0, NULL, type, id, NULL, serial, desc, NULL);
}
FT_STATUS FT_GetDriverVersion(void *h, uint32_t *version) { CHECK(h); *version = 0x00021200; return FT_OK; }
FT_STATUS FT_GetComPortNumber(void *h, int32_t *port) { CHECK(h); *port = -1; return FT_OK; }
FT_STATUS FT_SetLatencyTimer(void *h, unsigned char ms) { CHECK(h); d->latency = ms; return FT_OK; }
FT_STATUS FT_GetLatencyTimer(void *h, unsigned char *ms) { CHECK(h); *ms = (unsigned char)d->latency; return FT_OK; }
FT_STATUS FT_GetBitMode(void *h, unsigned char *mode) { CHECK(h); *mode = 0; return FT_OK; }
FT_STATUS FT_SetUSBParameters(void *h, uint32_t in, uint32_t out) { (void)out; CHECK(h); d->usb_in = in; return FT_OK; }
FT_STATUS FT_ResetDevice(void *h) { CHECK(h); return FT_OK; }
FT_STATUS FT_ResetPort(void *h) { CHECK(h); return FT_OK; }
FT_STATUS FT_CyclePort(void *h) { CHECK(h); return FT_OK; }
FT_STATUS FT_Rescan(void) { return FT_OK; }
FT_STATUS FT_Reload(uint16_t vid, uint16_t pid) { (void)vid; (void)pid; return FT_OK; }
FT_STATUS FT_SetResetPipeRetryCount(void *h, uint32_t n) { CHECK(h); d->pipe_retries = n; return FT_OK; }
FT_STATUS FT_StopInTask(void *h) { CHECK(h); return FT_OK; }
FT_STATUS FT_RestartInTask(void *h) { CHECK(h); return FT_OK; }
FT_STATUS FT_SetDeadmanTimeout(void *h, uint32_t ms) { CHECK(h); d->deadman = ms; return FT_OK; }
FT_STATUS FT_EE_UASize(void *h, uint32_t *size) { CHECK(h); *size = sizeof d->eeprom; return FT_OK; }
FT_STATUS FT_EE_UARead(void *h, unsigned char *buf, uint32_t n, uint32_t *got) {
    CHECK(h);
    uint32_t k = n < sizeof d->eeprom ? n : sizeof d->eeprom;
    memcpy(buf, d->eeprom, k);
    *got = k;
    return FT_OK;
}
FT_STATUS FT_EE_UAWrite(void *h, const unsigned char *buf, uint32_t n) {
    CHECK(h);
    if (n > sizeof d->eeprom) return FT_INVALID_PARAMETER;
    memcpy(d->eeprom, buf, n);
    return FT_OK;
}
/* FTChipID library */
uint32_t FTID_GetChipIDFromHandle(void *h, unsigned long *chip) {
    if (!handle_ok(h)) return 1;
    *chip = env_u32("FTD2XX_SIM_CHIPID", 0x5A3C1E0F);
    return 0;
}
