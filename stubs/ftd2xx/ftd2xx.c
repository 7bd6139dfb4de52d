/* Stand-in for the FTDI D2XX driver (FTD2XX.DLL): each FT_ call goes to a simulated meter, a
   Unix-domain stream socket "<description>@<serial>" in $ORION_METERS (default /tmp/orion-meters).
   FT_SetBaudRate tells the meter the host baud in-band as a NUL byte, the baud in decimal, '\n'.
   A real meter's reply is queued within the program's fixed pause; the simulated one, another
   thread or process, can be held up by a busy machine, so after a write FT_GetQueueStatus waits up
   to the read time-out for the first bytes of the reply (asked: written, nothing received since). */
#include <dirent.h>
#include <poll.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/ioctl.h>
#include <sys/socket.h>
#include <sys/un.h>
#include <time.h>
#include <unistd.h>

enum { FT_OK, FT_INVALID_HANDLE, FT_DEVICE_NOT_FOUND, FT_DEVICE_NOT_OPENED, FT_IO_ERROR };
#define SLOTS 256
static struct { int h, fd, readMs, asked; } slot[SLOTS];
static int lastHandle;

static const char *dir(void) { const char *d = getenv("ORION_METERS"); return d && *d ? d : "/tmp/orion-meters"; }
static long now(void) { struct timespec t; clock_gettime(CLOCK_MONOTONIC, &t); return t.tv_sec * 1000L + t.tv_nsec / 1000000; }
static int cmp(const void *a, const void *b) { return strcmp(*(char *const *)a, *(char *const *)b); }

/* Socket names in the folder, sorted; returns their count, caller frees. */
static int names(char ***out) {
    DIR *d = opendir(dir());
    char **v = NULL; int n = 0;
    struct dirent *e;
    while (d && (e = readdir(d)))
        if (strchr(e->d_name, '@')) {
            v = realloc(v, (n + 1) * sizeof *v);
            v[n++] = strdup(e->d_name);
        }
    if (d) closedir(d);
    qsort(v, n, sizeof *v, cmp);
    *out = v;
    return n;
}
static void freeNames(char **v, int n) { while (n--) free(v[n]); free(v); }

static int fdOf(int h) { return h > 0 && slot[h % SLOTS].h == h ? slot[h % SLOTS].fd : -1; }

int FT_ListDevices(void *arg1, void *arg2, unsigned int flags) {
    char **v; int n = names(&v), i = (int)(intptr_t)arg1, st = FT_OK;
    if (flags & 0x80000000u) *(int *)arg1 = n;
    else if (i < 0 || i >= n) st = FT_DEVICE_NOT_FOUND;
    else if ((flags & 3) == 1) snprintf(arg2, 16, "%s", strchr(v[i], '@') + 1);
    else snprintf(arg2, 64, "%.*s", (int)(strchr(v[i], '@') - v[i]), v[i]);
    freeNames(v, n);
    return st;
}

int FT_OpenEx(const char *serial, int flags, int *handle) {
    char **v; int n = names(&v), fd = -1;
    struct sockaddr_un a = { .sun_family = AF_UNIX };
    (void)flags;
    for (int i = 0; i < n && fd < 0; i++)
        if (!strcmp(strchr(v[i], '@') + 1, serial)) {
            snprintf(a.sun_path, sizeof a.sun_path, "%s/%s", dir(), v[i]);
            fd = socket(AF_UNIX, SOCK_STREAM, 0);
            if (connect(fd, (struct sockaddr *)&a, sizeof a)) { close(fd); fd = -1; }
        }
    freeNames(v, n);
    if (fd < 0) return FT_DEVICE_NOT_FOUND;
    int h = __sync_add_and_fetch(&lastHandle, 1);
    slot[h % SLOTS].fd = fd; slot[h % SLOTS].readMs = 0; slot[h % SLOTS].asked = 0; slot[h % SLOTS].h = h;
    *handle = h;
    return FT_OK;
}

int FT_Close(int h) {
    int fd = fdOf(h);
    if (fd < 0) return FT_INVALID_HANDLE;
    slot[h % SLOTS].h = 0;
    close(fd);
    return FT_OK;
}

int FT_Write(int h, const void *buf, int size, int *written) {
    int fd = fdOf(h);
    if (fd < 0) return FT_INVALID_HANDLE;
    *written = 0;
    if (send(fd, buf, size, MSG_NOSIGNAL) != size) return FT_IO_ERROR;
    *written = size;
    slot[h % SLOTS].asked = 1;
    return FT_OK;
}

int FT_Read(int h, void *buf, int size, int *got) {
    int fd = fdOf(h);
    if (fd < 0) return FT_INVALID_HANDLE;
    struct pollfd p = { fd, POLLIN, 0 };
    long end = now() + slot[h % SLOTS].readMs, left;
    *got = 0;
    while (*got < size && (left = end - now()) >= 0 && poll(&p, 1, left) > 0) {
        ssize_t r = recv(fd, (char *)buf + *got, size - *got, 0);
        if (r <= 0) return FT_IO_ERROR;
        *got += r;
        slot[h % SLOTS].asked = 0;
    }
    return FT_OK;
}

int FT_GetQueueStatus(int h, int *rx) {
    int fd = fdOf(h);
    if (fd < 0) return FT_INVALID_HANDLE;
    struct pollfd p = { fd, POLLIN, 0 };
    int readable = poll(&p, 1, slot[h % SLOTS].asked ? slot[h % SLOTS].readMs : 0) > 0;
    slot[h % SLOTS].asked = 0;
    if (ioctl(fd, FIONREAD, rx)) return FT_IO_ERROR;
    return readable && *rx == 0 ? FT_IO_ERROR : FT_OK; /* readable with nothing queued: meter gone */
}

int FT_Purge(int h, int mask) {
    int fd = fdOf(h);
    char b[256];
    if (fd < 0) return FT_INVALID_HANDLE;
    if (mask & 1) while (recv(fd, b, sizeof b, MSG_DONTWAIT) > 0) ;
    return FT_OK;
}

int FT_SetBaudRate(int h, int baud) {
    int fd = fdOf(h);
    char b[16];
    if (fd < 0) return FT_INVALID_HANDLE;
    int n = snprintf(b, sizeof b, "%c%d\n", 0, baud);
    return send(fd, b, n, MSG_NOSIGNAL) == n ? FT_OK : FT_IO_ERROR;
}

int FT_SetTimeouts(int h, int readMs, int writeMs) {
    (void)writeMs;
    if (fdOf(h) < 0) return FT_INVALID_HANDLE;
    slot[h % SLOTS].readMs = readMs;
    return FT_OK;
}

int FT_SetDataCharacteristics(int h, unsigned char bits, unsigned char stop, unsigned char parity) {
    (void)bits; (void)stop; (void)parity;
    return fdOf(h) < 0 ? FT_INVALID_HANDLE : FT_OK;
}

int FT_SetFlowControl(int h, short flow, unsigned char xon, unsigned char xoff) {
    (void)flow; (void)xon; (void)xoff;
    return fdOf(h) < 0 ? FT_INVALID_HANDLE : FT_OK;
}
