/*
 * Stand-in for mpusbapi.dll, the Windows USB driver library, and for the field monitor behind it.
 * Neither is to be had here. Built as libmpusbapi.so, which Mono loads for DllImport "mpusbapi.dll".
 * It holds only the functions ARUSBTMC calls, and a device that answers the program's commands
 * over USBTMC framing: a 12-byte header whose bytes 4 to 7 hold the length, little-endian.
 *
 * Settings, read from the environment each time they are asked for:
 *   MPUSB_DEVICES  how many devices are attached (0, 1 or 2; 1 when unset)
 *   MPUSB_IDN      the *IDN? answer, "maker,model,revision" ("MAKER,FM7004A,REV2.10" when unset)
 */
#include <stdlib.h>
#include <string.h>

#define SLOTS 6
#define PACKETS 5
#define PACKET_SIZE 96
#define HEADER 12

/* Each slot holds a 6-character serial and a 6-character MMDDYY date, then five packets of
 * table data. Character 255 throughout marks an empty slot, as on a new device. */
static unsigned char headers[SLOTS + 1][12];
static unsigned char tables[SLOTS + 1][PACKETS][PACKET_SIZE];
static int initialized;

/* The answer to the last command, returned behind a header by the read after a MsgID 2. */
static unsigned char reply[HEADER + 3 + 2 + PACKET_SIZE];
static int reply_length, pending_length;

static void init(void)
{
    if (!initialized) {
        memset(headers, 255, sizeof headers);
        memset(tables, 255, sizeof tables);
        initialized = 1;
    }
}

static int attached(void)
{
    const char *count = getenv("MPUSB_DEVICES");
    return count ? atoi(count) : 1;
}

static unsigned char sum(const unsigned char *data, int length)
{
    unsigned int total = 0;
    for (int i = 0; i < length; i++)
        total += data[i];
    return (unsigned char)total;
}

static void answer(const void *data, int length)
{
    memcpy(reply + HEADER, data, length);
    reply_length = length;
}

/* Carries out one command and keeps its answer. */
static void command(const unsigned char *data, int length)
{
    int slot = length > 3 ? data[3] : 0;
    reply_length = 0;
    if (length >= 5 && memcmp(data, "*IDN?", 5) == 0) {
        const char *idn = getenv("MPUSB_IDN");
        if (!idn)
            idn = "MAKER,FM7004A,REV2.10";
        answer(idn, (int)strlen(idn) < PACKET_SIZE ? (int)strlen(idn) : PACKET_SIZE);
        return;
    }
    if (length < 5 || slot < 1 || slot > SLOTS)
        return;
    if (memcmp(data, "CTD", 3) == 0) {
        if (length >= 4 + 12) {
            unsigned char check;
            memcpy(headers[slot], data + 4, 12);
            check = sum(data + 4, 12);
            answer(&check, 1);
        } else {
            unsigned char query[4 + 12];
            memcpy(query, data, 4);
            memcpy(query + 4, headers[slot], 12);
            answer(query, sizeof query);
        }
    } else if (memcmp(data, "CTV", 3) == 0 && data[4] < PACKETS) {
        unsigned char *packet = tables[slot][data[4]];
        if (length >= 5 + PACKET_SIZE) {
            unsigned char check;
            memcpy(packet, data + 5, PACKET_SIZE);
            check = sum(packet, PACKET_SIZE);
            answer(&check, 1);
        } else {
            unsigned char query[5 + PACKET_SIZE];
            memcpy(query, data, 5);
            memcpy(query + 5, packet, PACKET_SIZE);
            answer(query, sizeof query);
        }
    }
}

static int little_endian(const unsigned char *bytes)
{
    return bytes[0] | bytes[1] << 8 | bytes[2] << 16 | bytes[3] << 24;
}

int _MPUSBGetDeviceCount(const char *vid_pid)
{
    (void)vid_pid;
    return attached();
}

int _MPUSBOpen(int instance, const char *vid_pid, const char *endpoint, int direction, int reserved)
{
    (void)vid_pid; (void)endpoint; (void)reserved;
    init();
    if (instance >= attached())
        return -1;
    return 100 + direction;
}

int _MPUSBClose(int handle)
{
    (void)handle;
    return 1;
}

int _MPUSBWrite(int handle, unsigned char *data, int length, int *written, int timeout)
{
    (void)handle; (void)timeout;
    if (attached() < 1 || length < HEADER)
        return 0;
    if (data[0] == 1) {
        int size = little_endian(data + 4);
        command(data + HEADER, size < length - HEADER ? size : length - HEADER);
    } else if (data[0] == 2) {
        memcpy(reply, data, 4);
        pending_length = reply_length;
    }
    *written = length;
    return 1;
}

int _MPUSBRead(int handle, unsigned char *data, int length, int *read, int timeout)
{
    (void)handle; (void)timeout;
    int total = HEADER + pending_length;
    if (attached() < 1)
        return 0;
    reply[4] = pending_length & 255;
    reply[5] = pending_length >> 8 & 255;
    reply[6] = reply[7] = 0;
    memset(reply + 8, 0, 4);
    if (total > length)
        total = length;
    memcpy(data, reply, total);
    *read = total;
    pending_length = 0;
    return 1;
}
