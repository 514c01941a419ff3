/*
 * Stand-in for the Win32 serial port calls of kernel32.dll that GsmLink's SerialCommAPI declares,
 * for Mono on Linux: "COMn" is opened as the tty named by the environment variable GSMLINK_COMn,
 * and the port settings, time-outs and purges go through termios and poll(). As on Windows a port is
 * opened for exclusive access: an exclusive lock on the tty, freed by CloseHandle, refuses a second open
 * in this or another process.
 * Build: gcc -shared -fPIC -o libkernel32.so kernel32.c
 */
#include <errno.h>
#include <fcntl.h>
#include <poll.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/file.h>
#include <termios.h>
#include <time.h>
#include <unistd.h>

typedef struct {
    int32_t DCBlength, BaudRate, Flags;
    int16_t wReserved, XonLim, XoffLim;
    uint8_t ByteSize, Parity, StopBits, XonChar, XoffChar, ErrorChar, EofChar, EvtChar;
    int16_t wReserved1;
} DCB;

typedef struct {
    uint32_t ReadIntervalTimeout, ReadTotalTimeoutMultiplier, ReadTotalTimeoutConstant;
    uint32_t WriteTotalTimeoutMultiplier, WriteTotalTimeoutConstant;
} COMMTIMEOUTS;

#define MAX_PORTS 1024
static COMMTIMEOUTS timeouts[MAX_PORTS];

static const struct { int rate; speed_t speed; } speeds[] = {
    {1200, B1200}, {2400, B2400}, {4800, B4800}, {9600, B9600}, {19200, B19200},
    {38400, B38400}, {57600, B57600}, {115200, B115200}, {230400, B230400}};

static long long now_ms(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return (long long)t.tv_sec * 1000 + t.tv_nsec / 1000000;
}

static int valid(intptr_t h) { return h >= 0 && h < MAX_PORTS; }

intptr_t CreateFile(const char *name, uint32_t access, uint32_t share, void *security,
                    uint32_t disposition, uint32_t flags, void *templ)
{
    char var[64];
    const char *port = name, *path;
    if (strncmp(port, "\\\\.\\", 4) == 0) port += 4;
    snprintf(var, sizeof var, "GSMLINK_%s", port);
    for (char *c = var; *c; c++) if (*c >= 'a' && *c <= 'z') *c -= 32;
    path = getenv(var);
    if (path == NULL) return -1;
    int fd = open(path, O_RDWR | O_NOCTTY | O_CLOEXEC);
    if (fd < 0) return -1;
    if (fd >= MAX_PORTS || flock(fd, LOCK_EX | LOCK_NB) != 0) { close(fd); return -1; }
    memset(&timeouts[fd], 0, sizeof timeouts[fd]);
    return fd;
}

int CloseHandle(intptr_t h) { return valid(h) && close((int)h) == 0; }

/* Waits for data up to the total read time-out (multiplier x bytes + constant); none set waits for
 * all the bytes asked for. */
int ReadFile(intptr_t h, uint8_t *buffer, uint32_t count, uint32_t *read_count, void *overlapped)
{
    if (!valid(h)) return 0;
    COMMTIMEOUTS *t = &timeouts[h];
    int blocking = !t->ReadIntervalTimeout && !t->ReadTotalTimeoutMultiplier && !t->ReadTotalTimeoutConstant;
    long long deadline = now_ms() + (long long)t->ReadTotalTimeoutMultiplier * count + t->ReadTotalTimeoutConstant;
    uint32_t done = 0;
    while (done < count) {
        long long left = deadline - now_ms();
        if (!blocking && left <= 0) break;
        struct pollfd p = {(int)h, POLLIN, 0};
        int r = poll(&p, 1, blocking ? -1 : (int)left);
        if (r < 0 && errno == EINTR) continue;
        if (r <= 0) break;
        ssize_t n = read((int)h, buffer + done, count - done);
        if (n < 0 && errno == EINTR) continue;
        if (n <= 0) break;
        done += (uint32_t)n;
    }
    *read_count = done;
    return 1;
}

int WriteFile(intptr_t h, const uint8_t *buffer, uint32_t count, uint32_t *written, void *overlapped)
{
    if (!valid(h)) return 0;
    COMMTIMEOUTS *t = &timeouts[h];
    long long limit = (long long)t->WriteTotalTimeoutMultiplier * count + t->WriteTotalTimeoutConstant;
    long long deadline = now_ms() + limit;
    uint32_t done = 0;
    while (done < count) {
        struct pollfd p = {(int)h, POLLOUT, 0};
        long long left = deadline - now_ms();
        if (limit && left <= 0) break;
        int r = poll(&p, 1, limit ? (int)left : -1);
        if (r < 0 && errno == EINTR) continue;
        if (r <= 0) break;
        ssize_t n = write((int)h, buffer + done, count - done);
        if (n < 0 && errno == EINTR) continue;
        if (n <= 0) break;
        done += (uint32_t)n;
    }
    *written = done;
    return 1;
}

/* DCB.Flags bits: fOutxCtsFlow, fOutxDsrFlow, fDtrControl (2 bits), fOutX, fInX, fRtsControl (2 bits). */
#define F_OUTX_CTS 0x4
#define F_OUTX_DSR 0x8
#define F_DTR_MASK 0x30
#define F_OUTX 0x100
#define F_INX 0x200
#define F_RTS_MASK 0x3000

/* "baud=19200 parity=N data=8 stop=1", in the mode syntax: only the fields named are changed, but
 * handshaking is off unless xon=on, octs=on, odsr=on, rts=hs or dtr=hs name it. */
int BuildCommDCB(const char *def, DCB *dcb)
{
    char key[16], value[16];
    const char *s = def;
    int used;
    dcb->Flags = (dcb->Flags & ~(F_OUTX_CTS | F_OUTX_DSR | F_DTR_MASK | F_OUTX | F_INX | F_RTS_MASK)) | 0x10 | 0x1000; /* DTR and RTS on */
    while (sscanf(s, " %15[^=]=%15s%n", key, value, &used) == 2) {
        s += used;
        if (strcmp(key, "baud") == 0) dcb->BaudRate = atoi(value);
        else if (strcmp(key, "xon") == 0 && strcmp(value, "on") == 0) dcb->Flags |= F_OUTX | F_INX;
        else if (strcmp(key, "octs") == 0 && strcmp(value, "on") == 0) dcb->Flags |= F_OUTX_CTS;
        else if (strcmp(key, "odsr") == 0 && strcmp(value, "on") == 0) dcb->Flags |= F_OUTX_DSR;
        else if (strcmp(key, "rts") == 0 && strcmp(value, "hs") == 0) dcb->Flags = (dcb->Flags & ~F_RTS_MASK) | 0x2000;
        else if (strcmp(key, "dtr") == 0 && strcmp(value, "hs") == 0) dcb->Flags = (dcb->Flags & ~F_DTR_MASK) | 0x20;
        else if (strcmp(key, "data") == 0) dcb->ByteSize = (uint8_t)atoi(value);
        else if (strcmp(key, "parity") == 0) {
            const char *p = strchr("NOEMS", value[0] & ~32);
            if (p == NULL || value[0] == 0) return 0;
            dcb->Parity = (uint8_t)(p - "NOEMS");
        } else if (strcmp(key, "stop") == 0) {
            if (strcmp(value, "1") == 0) dcb->StopBits = 0;
            else if (strcmp(value, "1.5") == 0) dcb->StopBits = 1;
            else if (strcmp(value, "2") == 0) dcb->StopBits = 2;
            else return 0;
        } else return 0;
    }
    return 1;
}

int GetCommState(intptr_t h, DCB *dcb)
{
    struct termios tio;
    if (!valid(h) || tcgetattr((int)h, &tio) != 0) return 0;
    memset(dcb, 0, sizeof *dcb);
    dcb->DCBlength = sizeof *dcb;
    speed_t speed = cfgetospeed(&tio);
    for (size_t i = 0; i < sizeof speeds / sizeof speeds[0]; i++)
        if (speeds[i].speed == speed) dcb->BaudRate = speeds[i].rate;
    switch (tio.c_cflag & CSIZE) {
    case CS5: dcb->ByteSize = 5; break;
    case CS6: dcb->ByteSize = 6; break;
    case CS7: dcb->ByteSize = 7; break;
    default: dcb->ByteSize = 8;
    }
    dcb->Parity = !(tio.c_cflag & PARENB) ? 0 : (tio.c_cflag & PARODD) ? 1 : 2;
    dcb->StopBits = (tio.c_cflag & CSTOPB) ? 2 : 0;
    return 1;
}

int SetCommState(intptr_t h, DCB *dcb)
{
    struct termios tio;
    speed_t speed = 0;
    if (!valid(h) || tcgetattr((int)h, &tio) != 0) return 0;
    for (size_t i = 0; i < sizeof speeds / sizeof speeds[0]; i++)
        if (speeds[i].rate == dcb->BaudRate) speed = speeds[i].speed;
    if (speed == 0) return 0;
    cfmakeraw(&tio);
    cfsetispeed(&tio, speed);
    cfsetospeed(&tio, speed);
    tio.c_cflag &= ~(CSIZE | PARENB | PARODD | CSTOPB);
    tio.c_cflag |= CLOCAL | CREAD;
    switch (dcb->ByteSize) {
    case 5: tio.c_cflag |= CS5; break;
    case 6: tio.c_cflag |= CS6; break;
    case 7: tio.c_cflag |= CS7; break;
    case 8: tio.c_cflag |= CS8; break;
    default: return 0;
    }
    if (dcb->Parity == 1) tio.c_cflag |= PARENB | PARODD;
    else if (dcb->Parity == 2) tio.c_cflag |= PARENB;
    else if (dcb->Parity > 4) return 0;
    if (dcb->StopBits == 2) tio.c_cflag |= CSTOPB;
    /* XON/XOFF and CTS/RTS map to termios; a tty has no DSR/DTR handshake, so that one is kept in
     * the DCB only. */
    tio.c_iflag &= ~(IXON | IXOFF);
    if (dcb->Flags & F_OUTX) tio.c_iflag |= IXON;
    if (dcb->Flags & F_INX) tio.c_iflag |= IXOFF;
    if ((dcb->Flags & F_OUTX_CTS) || (dcb->Flags & F_RTS_MASK) == 0x2000) tio.c_cflag |= CRTSCTS;
    else tio.c_cflag &= ~CRTSCTS;
    tio.c_cc[VMIN] = 0;
    tio.c_cc[VTIME] = 0;
    return tcsetattr((int)h, TCSANOW, &tio) == 0;
}

int GetCommTimeouts(intptr_t h, COMMTIMEOUTS *t)
{
    if (!valid(h)) return 0;
    *t = timeouts[h];
    return 1;
}

int SetCommTimeouts(intptr_t h, COMMTIMEOUTS *t)
{
    if (!valid(h)) return 0;
    timeouts[h] = *t;
    return 1;
}

int SetupComm(intptr_t h, uint32_t in_queue, uint32_t out_queue) { return valid(h); }

int ClearCommError(intptr_t h, uint32_t *errors, void *stat)
{
    if (!valid(h)) return 0;
    *errors = 0;
    return 1;
}

/* PURGE_TXCLEAR 4 and PURGE_RXCLEAR 8 drop what is queued; the abort flags have nothing to cancel. */
int PurgeComm(intptr_t h, uint32_t flags)
{
    if (!valid(h)) return 0;
    if ((flags & 8) && (flags & 4)) return tcflush((int)h, TCIOFLUSH) == 0;
    if (flags & 8) return tcflush((int)h, TCIFLUSH) == 0;
    if (flags & 4) return tcflush((int)h, TCOFLUSH) == 0;
    return 1;
}
