/* Stand-in for bin\PICBOOT.dll, the bootloader library, and for the controller behind it: keeps the
   controller's memory, erases, writes and reads it at the addresses given (device addresses of
   BytesPerAddr bytes), answers the device-ID read at 0xFF0000, the version packet and the
   reset-vector read, and writes the memory image to picboot_memory.bin when the port is closed. */
#include <stdio.h>
#include <string.h>


/* Laid out as Firmware_Update's PIC Structure, with natural alignment. */
typedef struct {
    unsigned char BootCmd;
    short BootDatLen;
    int BootAddr;
    short BytesPerBlock;
    unsigned char BytesPerAddr;
    short MaxRetrys;
    short DeviceType;
} PIC;

#define MEMORY_SIZE 0x10000
#define DEVICE_ID 0x4205        /* [DEVICELIST] 16901 in bin\INIT.INI */
#define ERASE_BLOCK 2048        /* bytes, eraseblock in bin\INIT.INI */
#define VERSION_MAJOR 1
#define VERSION_MINOR 5

static unsigned char memory[MEMORY_SIZE];
static int opened;

int OpenPIC(const char *port, int bit_rate, int timeout)
{
    (void)port; (void)bit_rate; (void)timeout;
    if (!opened)
        memset(memory, 0xFF, sizeof memory);
    opened = 1;
    return 1;
}

short ClosePIC(int handle)
{
    FILE *image = fopen("picboot_memory.bin", "wb");
    (void)handle;
    if (!image)
        return -1;
    fwrite(memory, 1, sizeof memory, image);
    fclose(image);
    return 1;
}

/* 00 00 goes to run mode; nothing is answered. */
short SendPacket(int handle, unsigned char *data, short count)
{
    (void)handle; (void)data;
    return count;
}

/* 00 02 asks for the version, 01 for config bytes (the reset vector from byte 5), 08 ends a write. */
short SendGetPacket(int handle, unsigned char *data, short count, short limit, short retries)
{
    (void)handle; (void)count; (void)limit; (void)retries;
    switch (data[0]) {
    case 0:
        data[2] = VERSION_MINOR;
        data[3] = VERSION_MAJOR;
        return 4;
    case 1:
        memcpy(data + 5, memory, 8);
        return 13;
    case 8:
        return 1;
    }
    return -1;
}

static int in_memory(long start, long length)
{
    return start >= 0 && length >= 0 && start + length <= MEMORY_SIZE;
}

short ReadPIC(int handle, PIC *pic, unsigned char *data)
{
    long start = (long)pic->BootAddr * pic->BytesPerAddr;
    (void)handle;
    if (pic->BootAddr == 0xFF0000) {
        data[0] = DEVICE_ID & 0xFF;
        data[1] = DEVICE_ID >> 8;
        data[2] = data[3] = 0;
        return 4;
    }
    if (!in_memory(start, pic->BootDatLen))
        return -2;
    memcpy(data, memory + start, pic->BootDatLen);
    return pic->BootDatLen;
}

short WritePIC(int handle, PIC *pic, unsigned char *data)
{
    long start = (long)pic->BootAddr * pic->BytesPerAddr;
    (void)handle;
    if (!in_memory(start, pic->BootDatLen))
        return -2;
    memcpy(memory + start, data, pic->BootDatLen);
    return pic->BootDatLen;
}

/* Erases blocks from a device address; the stand-in's controller has 2 bytes per address. */
short ErasePIC(int handle, int address, unsigned char blocks, unsigned char retries)
{
    long start = (long)address * 2;
    (void)handle; (void)retries;
    if (!in_memory(start, (long)blocks * ERASE_BLOCK))
        return -2;
    memset(memory + start, 0xFF, (size_t)blocks * ERASE_BLOCK);
    return 1;
}
