/* slxdevice.c - a plain stand-in for the data-acquisition device, which is not here. It serves
 * Modbus on libmodbus, with the register map that slxcom.c describes, for one unit id:
 *   slxdevice PORT ID [NAME=VALUE ...]
 * PORT is a serial path (RTU at 19200 8E1) or tcp:N (Modbus TCP on 127.0.0.1 port N).
 * NAME=VALUE sets an input before it starts: aN=counts, dN=0|1, fwC=text (revision of category C),
 * commC=text (the comm board's; without one, reading it gives a Modbus exception).
 * It prints a line for each request it serves and for each TCP client that comes or goes. */
#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <modbus/modbus.h>

#define SPAN 0x10000
#define BOARD_SPAN 256
#define COMM_BOARD_BASE 4096
#define CATEGORIES 16

static modbus_mapping_t *map;
static int comm_board[CATEGORIES];

static void set_text(int base, const char *text)
{
    for (size_t i = 0; i < strlen(text) && i < 32; i++)
        map->tab_input_registers[base + i / 2] |= (unsigned char)text[i] << (i % 2 ? 0 : 8);
}

static int set_input(const char *arg)
{
    const char *eq = strchr(arg, '=');
    int n;
    if (!eq) return -1;
    if (sscanf(arg, "a%d=", &n) == 1 && n >= 0 && n < SPAN) map->tab_registers[n] = (uint16_t)atoi(eq + 1);
    else if (sscanf(arg, "d%d=", &n) == 1 && n >= 0 && n < SPAN) map->tab_bits[n] = atoi(eq + 1) != 0;
    else if (sscanf(arg, "fw%d=", &n) == 1 && n >= 0 && n < CATEGORIES) set_text(n * BOARD_SPAN, eq + 1);
    else if (sscanf(arg, "comm%d=", &n) == 1 && n >= 0 && n < CATEGORIES) {
        set_text(COMM_BOARD_BASE + n * BOARD_SPAN, eq + 1);
        comm_board[n] = 1;
    } else return -1;
    return 0;
}

/* Answers one request and prints what it read or wrote. */
static void serve(modbus_t *ctx, const uint8_t *req, int len)
{
    int hl = modbus_get_header_length(ctx);
    int fn = req[hl], addr = req[hl + 1] << 8 | req[hl + 2], qty = req[hl + 3] << 8 | req[hl + 4];
    int comm = addr - COMM_BOARD_BASE;
    if (fn == MODBUS_FC_READ_INPUT_REGISTERS && comm >= 0 && comm / BOARD_SPAN < CATEGORIES && !comm_board[comm / BOARD_SPAN]) {
        modbus_reply_exception(ctx, req, MODBUS_EXCEPTION_ILLEGAL_DATA_ADDRESS);
        printf("read revision %d: no comm board, exception\n", addr);
        return;
    }
    modbus_reply(ctx, req, len, map);
    if (fn == MODBUS_FC_WRITE_SINGLE_COIL || fn == MODBUS_FC_WRITE_SINGLE_REGISTER) qty = 1;
    if (addr + qty > SPAN) return;
    switch (fn) {
    case MODBUS_FC_READ_COILS: printf("read digital"); break;
    case MODBUS_FC_WRITE_SINGLE_COIL: case MODBUS_FC_WRITE_MULTIPLE_COILS: printf("write digital"); break;
    case MODBUS_FC_READ_HOLDING_REGISTERS: printf("read analog"); break;
    case MODBUS_FC_WRITE_SINGLE_REGISTER: case MODBUS_FC_WRITE_MULTIPLE_REGISTERS: printf("write analog"); break;
    case MODBUS_FC_READ_INPUT_REGISTERS: printf("read revision"); break;
    default: printf("function %d at %d\n", fn, addr); return;
    }
    int bits = fn == MODBUS_FC_READ_COILS || fn == MODBUS_FC_WRITE_SINGLE_COIL || fn == MODBUS_FC_WRITE_MULTIPLE_COILS;
    printf(" %d-%d:", addr, addr + qty - 1);
    for (int i = addr; i < addr + qty; i++) {
        if (bits) printf(" %d", map->tab_bits[i]);
        else if (fn == MODBUS_FC_READ_INPUT_REGISTERS) printf(" %04x", map->tab_input_registers[i]);
        else printf(" %d", (int16_t)map->tab_registers[i]);
    }
    printf("\n");
}

/* Serves requests for unit id until the line fails; returns errno then. */
static int serve_all(modbus_t *ctx, int id)
{
    uint8_t req[MODBUS_MAX_ADU_LENGTH];
    int hl = modbus_get_header_length(ctx);
    for (;;) {
        int len = modbus_receive(ctx, req);
        if (len > 0 && req[hl - 1] == id) serve(ctx, req, len);
        else if (len == -1 && errno < MODBUS_ENOBASE) return errno;
        else if (len == -1) modbus_flush(ctx);
    }
}

int main(int argc, char **argv)
{
    int port, id = argc > 2 ? atoi(argv[2]) : 0;
    modbus_t *ctx;
    setvbuf(stdout, NULL, _IOLBF, 0);
    map = modbus_mapping_new(SPAN, 0, SPAN, SPAN);
    if (argc < 3 || id < 1 || id > 247 || !map) {
        fprintf(stderr, "usage: slxdevice PORT|tcp:N ID [aN=counts] [dN=0|1] [fwC=text] [commC=text]\n");
        return 2;
    }
    for (int i = 3; i < argc; i++) {
        if (set_input(argv[i])) {
            fprintf(stderr, "slxdevice: not an input: %s\n", argv[i]);
            return 2;
        }
    }
    if (sscanf(argv[1], "tcp:%d", &port) == 1) {
        ctx = modbus_new_tcp("127.0.0.1", port);
        int server = ctx ? modbus_tcp_listen(ctx, 1) : -1;
        if (server == -1) {
            fprintf(stderr, "slxdevice: can't listen on %s: %s\n", argv[1], modbus_strerror(errno));
            return 1;
        }
        printf("unit %d listening on 127.0.0.1:%d\n", id, port);
        for (;;) {
            if (modbus_tcp_accept(ctx, &server) == -1) continue;
            printf("client connected\n");
            serve_all(ctx, id);
            printf("client gone\n");
            close(modbus_get_socket(ctx));
        }
    }
    ctx = modbus_new_rtu(argv[1], 19200, 'E', 8, 1);
    if (!ctx || modbus_set_slave(ctx, id) == -1 || modbus_connect(ctx) == -1) {
        fprintf(stderr, "slxdevice: can't open %s: %s\n", argv[1], modbus_strerror(errno));
        return 1;
    }
    printf("unit %d on %s\n", id, argv[1]);
    int err = serve_all(ctx, id);
    fprintf(stderr, "slxdevice: %s: %s\n", argv[1], modbus_strerror(err));
    return 1;
}
