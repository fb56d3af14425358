/* slxcom.c - a working replacement, built on libmodbus, for the device vendor's native library
 * slxcom.dll, which is not to be had here. Mono loads it as libslxcom.so for "slxcom.dll".
 * It holds only the entry points that the two programs call.
 *
 * Register map, shared with slxdevice.c: analog channel N of board type T is holding register
 * T*256+N (signed counts); digital channel N is coil T*256+N; the revision text of category C,
 * subsection S is in input registers from C*256+S*16 (the comm board's from 4096+C*256+S*16), two
 * ASCII characters a register, high byte first, padded with zeros.
 *
 * Every call returns 0 on success, else one of the codes below. Handles are small numbers, never 0.
 * SLXCOM_HOST, where it is set, replaces the host that slxOpenTcpPort is given. */
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <modbus/modbus.h>

enum {
    SLX_OK = 0,
    SLX_ERR_HANDLE = 1,    /* unknown port or device handle */
    SLX_ERR_OPEN = 2,      /* the port won't open */
    SLX_ERR_NO_ANSWER = 3, /* the device doesn't answer */
    SLX_ERR_EXCEPTION = 4, /* the device answered with a Modbus exception */
    SLX_ERR_ARGUMENT = 5   /* parity, quantity or buffer out of range, or no free handle */
};

#define MAX_PORTS 16
#define MAX_DEVICES 64
#define BOARD_SPAN 256
#define COMM_BOARD_BASE 4096
#define SUBSECTION_SPAN 16

static modbus_t *ports[MAX_PORTS];
static struct { uint32_t port; int id; } devices[MAX_DEVICES];

static modbus_t *port_of(uint32_t hdl)
{
    return hdl >= 1 && hdl <= MAX_PORTS ? ports[hdl - 1] : NULL;
}

/* The port of an open device, addressed to that device's unit id. */
static modbus_t *device_port(uint32_t dhdl)
{
    if (dhdl < 1 || dhdl > MAX_DEVICES) return NULL;
    modbus_t *ctx = port_of(devices[dhdl - 1].port);
    if (ctx) modbus_set_slave(ctx, devices[dhdl - 1].id);
    return ctx;
}

/* The code for a libmodbus call that returned -1. */
static int failure(modbus_t *ctx)
{
    if (errno > MODBUS_ENOBASE && errno < MODBUS_ENOBASE + MODBUS_EXCEPTION_MAX) return SLX_ERR_EXCEPTION;
    modbus_flush(ctx); /* a late answer must not be taken for the next one */
    return SLX_ERR_NO_ANSWER;
}

static int add_port(uint32_t *phdl, modbus_t *ctx)
{
    if (!ctx) return SLX_ERR_OPEN;
    if (modbus_connect(ctx) == -1) {
        modbus_free(ctx);
        return SLX_ERR_OPEN;
    }
    for (uint32_t i = 0; i < MAX_PORTS; i++) {
        if (!ports[i]) {
            ports[i] = ctx;
            *phdl = i + 1;
            return SLX_OK;
        }
    }
    modbus_close(ctx);
    modbus_free(ctx);
    return SLX_ERR_ARGUMENT;
}

int slxOpenRtuPort(uint32_t *phdl, const char *portName, int32_t baud, int32_t parity)
{
    if (parity < 0 || parity > 2) return SLX_ERR_ARGUMENT;
    return add_port(phdl, modbus_new_rtu(portName, baud, "NOE"[parity], 8, 1));
}

int slxOpenTcpPort(uint32_t *phdl, const char *hostName, uint16_t portNo)
{
    char service[8];
    const char *host = getenv("SLXCOM_HOST");
    snprintf(service, sizeof service, "%u", portNo);
    return add_port(phdl, modbus_new_tcp_pi(host && *host ? host : hostName, service));
}

int slxClosePort(uint32_t phdl)
{
    modbus_t *ctx = port_of(phdl);
    if (!ctx) return SLX_ERR_HANDLE;
    modbus_close(ctx);
    modbus_free(ctx);
    ports[phdl - 1] = NULL;
    return SLX_OK;
}

/* The device must answer a read of its first revision register; an exception is an answer too. */
int slxOpenDev(uint32_t *dhdl, uint8_t id, uint32_t phdl)
{
    uint16_t probe;
    modbus_t *ctx = port_of(phdl);
    if (!ctx) return SLX_ERR_HANDLE;
    modbus_set_slave(ctx, id);
    if (modbus_read_input_registers(ctx, 0, 1, &probe) == -1 && failure(ctx) == SLX_ERR_NO_ANSWER)
        return SLX_ERR_NO_ANSWER;
    for (uint32_t i = 0; i < MAX_DEVICES; i++) {
        if (!devices[i].port) {
            devices[i].port = phdl;
            devices[i].id = id;
            *dhdl = i + 1;
            return SLX_OK;
        }
    }
    return SLX_ERR_ARGUMENT;
}

int slxCloseDev(uint32_t dhdl)
{
    if (dhdl < 1 || dhdl > MAX_DEVICES || !devices[dhdl - 1].port) return SLX_ERR_HANDLE;
    devices[dhdl - 1].port = 0;
    return SLX_OK;
}

int slx200ReadAnalogCounts(uint32_t dhdl, int32_t type, uint8_t chan, int16_t *data, int32_t qty)
{
    modbus_t *ctx = device_port(dhdl);
    if (!ctx) return SLX_ERR_HANDLE;
    if (qty < 1 || qty > MODBUS_MAX_READ_REGISTERS) return SLX_ERR_ARGUMENT;
    return modbus_read_registers(ctx, type * BOARD_SPAN + chan, qty, (uint16_t *)data) == -1 ? failure(ctx) : SLX_OK;
}

int slx200WriteAnalogCounts(uint32_t dhdl, int32_t type, uint8_t chan, int16_t *data, int32_t qty)
{
    modbus_t *ctx = device_port(dhdl);
    if (!ctx) return SLX_ERR_HANDLE;
    if (qty < 1 || qty > MODBUS_MAX_WRITE_REGISTERS) return SLX_ERR_ARGUMENT;
    return modbus_write_registers(ctx, type * BOARD_SPAN + chan, qty, (uint16_t *)data) == -1 ? failure(ctx) : SLX_OK;
}

int slx200ReadDigitalData(uint32_t dhdl, int32_t type, uint8_t chan, int32_t *data, int32_t qty)
{
    uint8_t bits[MODBUS_MAX_READ_BITS];
    modbus_t *ctx = device_port(dhdl);
    if (!ctx) return SLX_ERR_HANDLE;
    if (qty < 1 || qty > MODBUS_MAX_READ_BITS) return SLX_ERR_ARGUMENT;
    if (modbus_read_bits(ctx, type * BOARD_SPAN + chan, qty, bits) == -1) return failure(ctx);
    for (int32_t i = 0; i < qty; i++) data[i] = bits[i];
    return SLX_OK;
}

int slx200WriteDigitalData(uint32_t dhdl, int32_t type, uint8_t chan, int32_t *data, int32_t qty)
{
    uint8_t bits[MODBUS_MAX_WRITE_BITS];
    modbus_t *ctx = device_port(dhdl);
    if (!ctx) return SLX_ERR_HANDLE;
    if (qty < 1 || qty > MODBUS_MAX_WRITE_BITS) return SLX_ERR_ARGUMENT;
    for (int32_t i = 0; i < qty; i++) bits[i] = data[i] != 0;
    return modbus_write_bits(ctx, type * BOARD_SPAN + chan, qty, bits) == -1 ? failure(ctx) : SLX_OK;
}

/* Reads the text from register base into buf, as much as fits with its closing zero. */
static int read_text(uint32_t dhdl, int base, char *buf, int32_t len)
{
    uint16_t regs[SUBSECTION_SPAN];
    modbus_t *ctx = device_port(dhdl);
    if (!ctx) return SLX_ERR_HANDLE;
    if (len < 1) return SLX_ERR_ARGUMENT;
    int nregs = len / 2 < SUBSECTION_SPAN ? len / 2 : SUBSECTION_SPAN;
    if (nregs > 0 && modbus_read_input_registers(ctx, base, nregs, regs) == -1) return failure(ctx);
    int n = 0;
    for (; n < len - 1 && n < nregs * 2; n++) {
        char c = n % 2 ? regs[n / 2] & 0xff : regs[n / 2] >> 8;
        if (!c) break;
        buf[n] = c;
    }
    buf[n] = '\0';
    return SLX_OK;
}

int slx200ReadFwRev(uint32_t dhdl, int32_t category, int32_t subsection, char *revision, int32_t len)
{
    return read_text(dhdl, category * BOARD_SPAN + subsection * SUBSECTION_SPAN, revision, len);
}

int slx200ReadCommBrdFwRev(uint32_t dhdl, int32_t category, int32_t subsection, char *revision, int32_t len)
{
    return read_text(dhdl, COMM_BOARD_BASE + category * BOARD_SPAN + subsection * SUBSECTION_SPAN, revision, len);
}
