/* Stand-in for FTDI's D2XX driver (libftd2xx.so): every device is a loopback, the bytes written
   come back to be read. The devices are read from FTD2XX_DEVICES at each call, entries
   "serial:description" separated by ';'. */
#include <stdint.h>
#include <string.h>
#include <stdlib.h>

enum { FT_OK, FT_INVALID_HANDLE, FT_DEVICE_NOT_FOUND, FT_DEVICE_NOT_OPENED,
       FT_INVALID_PARAMETER = 6, FT_INVALID_BAUD_RATE };
#define FT_LIST_NUMBER_ONLY 0x80000000u
#define FT_LIST_BY_INDEX 0x40000000u
#define FT_OPEN_BY_DESCRIPTION 2
#define FT_PURGE_RX 1
#define MAX_DEVICES 16
#define QUEUE_SIZE 4096

static struct device {
    int open, baud_rate, flow;
    unsigned char word_length, stop_bits, parity, xon, xoff;
    unsigned int length;
    unsigned char queue[QUEUE_SIZE];
} devices[MAX_DEVICES];

/* Copies device index's serial number (field 0) or description (1) into text; 0: no device. */
static int device_field(int index, int field, char *text, size_t size)
{
    const char *p = getenv("FTD2XX_DEVICES");
    size_t n;
    if (!p || !*p || index < 0 || index >= MAX_DEVICES) return 0;
    while (index-- > 0)
        if (!(p = strchr(p, ';')) || !*++p) return 0;
    n = strcspn(p, ":;");
    if (field) {
        p += n + (p[n] == ':');
        n = strcspn(p, ";");
    }
    if (n >= size) n = size - 1;
    memcpy(text, p, n);
    text[n] = 0;
    return 1;
}

/* A handle points at its device, as the driver's own handles are pointers. */
#define CHECK_HANDLE \
    if (handle < devices || handle >= devices + MAX_DEVICES || !handle->open) return FT_INVALID_HANDLE
#define DEVICE (*handle)

int FT_ListDevices(void *arg1, char *arg2, unsigned int flags)
{
    char text[64];
    int i = 0;
    if (flags & FT_LIST_NUMBER_ONLY) {
        while (device_field(i, 0, text, sizeof text)) i++;
        *(int *)arg1 = i;
        return FT_OK;
    }
    if (!(flags & FT_LIST_BY_INDEX)) return FT_INVALID_PARAMETER;
    if (!device_field((int)(intptr_t)arg1, (flags & FT_OPEN_BY_DESCRIPTION) != 0, arg2,
                      flags & FT_OPEN_BY_DESCRIPTION ? 64 : 16))
        return FT_DEVICE_NOT_FOUND;
    return FT_OK;
}

int FT_Open(int index, struct device **handle)
{
    char text[16];
    if (!device_field(index, 0, text, sizeof text)) return FT_DEVICE_NOT_FOUND;
    if (devices[index].open) return FT_DEVICE_NOT_OPENED;
    devices[index].open = 1;
    *handle = &devices[index];
    return FT_OK;
}

int FT_GetDeviceInfo(struct device *handle, int *type, int *id, char *serial, char *description, void *dummy)
{
    CHECK_HANDLE;
    *type = 5; /* FT_DEVICE_232R */
    *id = 0x04036001;
    device_field(handle - devices, 0, serial, 16);
    device_field(handle - devices, 1, description, 64);
    return FT_OK;
}

int FT_Close(struct device *handle)
{
    CHECK_HANDLE;
    memset(&DEVICE, 0, sizeof DEVICE);
    return FT_OK;
}

int FT_Read(struct device *handle, unsigned char *buffer, unsigned int size, unsigned int *returned)
{
    CHECK_HANDLE;
    if (size > DEVICE.length) size = DEVICE.length;
    memcpy(buffer, DEVICE.queue, size);
    DEVICE.length -= size;
    memmove(DEVICE.queue, DEVICE.queue + size, DEVICE.length);
    *returned = size;
    return FT_OK;
}

int FT_Write(struct device *handle, const unsigned char *buffer, unsigned int size, unsigned int *written)
{
    CHECK_HANDLE;
    if (size > QUEUE_SIZE - DEVICE.length) size = QUEUE_SIZE - DEVICE.length;
    memcpy(DEVICE.queue + DEVICE.length, buffer, size);
    DEVICE.length += size;
    *written = size;
    return FT_OK;
}

int FT_SetBaudRate(struct device *handle, unsigned int baud_rate)
{
    CHECK_HANDLE;
    if (baud_rate == 0 || baud_rate > 3000000) return FT_INVALID_BAUD_RATE;
    DEVICE.baud_rate = baud_rate;
    return FT_OK;
}

int FT_SetDataCharacteristics(struct device *handle, unsigned char word_length, unsigned char stop_bits,
                              unsigned char parity)
{
    CHECK_HANDLE;
    DEVICE.word_length = word_length;
    DEVICE.stop_bits = stop_bits;
    DEVICE.parity = parity;
    return FT_OK;
}

int FT_SetFlowControl(struct device *handle, int flow, unsigned char xon, unsigned char xoff)
{
    CHECK_HANDLE;
    DEVICE.flow = flow;
    DEVICE.xon = xon;
    DEVICE.xoff = xoff;
    return FT_OK;
}

int FT_Purge(struct device *handle, unsigned int mask)
{
    CHECK_HANDLE;
    if (mask & FT_PURGE_RX) DEVICE.length = 0;
    return FT_OK;
}

int FT_GetQueueStatus(struct device *handle, unsigned int *rx_bytes)
{
    CHECK_HANDLE;
    *rx_bytes = DEVICE.length;
    return FT_OK;
}
