/*
 * Stand-in for the FTCJTAG library, its FT2232 JTAG adapter ("Amontec JTAGkey A") and the target
 * board, an STM32F103 of medium density: none of them can be had here. Built into libftcjtag64.so
 * (and libftcjtag.so), it exports the entry points that src/Ftcjtag_module.vb declares, and
 * simulates the JTAG chain (boundary-scan TAP, then the Cortex-M3 debug TAP), the JTAG-DP, the
 * AHB-AP and the memory map behind it: flash with its interface, option bytes, SRAM and the debug
 * registers, after ST's reference manual RM0008. Its state lives as long as the process.
 */
#include <stdint.h>
#include <string.h>

#define FTC_SUCCESS 0
#define FTC_INVALID_HANDLE 1
#define FTC_DEVICE_NOT_FOUND 2
#define FTC_INVALID_DEVICE_INDEX 3
#define FTC_DEVICE_IN_USE 4
#define FTC_INVALID_CLOCK_DIVISOR 5
#define FTC_INVALID_NUMBER_BITS 6
#define FTC_INVALID_NUMBER_BYTES 7
#define FTC_NULL_POINTER 8
#define FTC_TOO_MANY_COMMANDS 9
#define FTC_INVALID_LANGUAGE 10
#define FTC_INVALID_STATUS_CODE 11

static const char *error_texts[] = {
    "Success", "Invalid handle", "Device not found", "Invalid device index", "Device in use",
    "Invalid clock divisor", "Invalid number of bits", "Invalid number of bytes",
    "Null pointer", "Too many read commands", "Language not supported", "Unknown status code"};

#define DEVICE_NAME "Amontec JTAGkey A"
#define LOCATION_ID 0x221
#define HANDLE 0x4A54
#define BASE_CLOCK_HZ 12000000

typedef struct { int32_t out1, high1, out2, high2, out3, high3, out4, high4; } gpio_t;

/* The adapter */
static int64_t open_handle;
static int srst_low, trst_low;
#define MAX_READS 64
static int read_count, read_ir[MAX_READS], read_bits[MAX_READS];

/* The chain: instructions, and the debug port's registers */
enum { DBG_ABORT = 8, DBG_DPACC = 10, DBG_APACC = 11, DBG_IDCODE = 14 };
enum { BSC_IDCODE = 1 };
#define DBG_IDCODE_VALUE 0x3BA00477u
#define BSC_IDCODE_VALUE 0x16410041u
static unsigned ir_dbg = DBG_IDCODE, ir_bsc = BSC_IDCODE;
static uint32_t dp_ctrl, dp_select, read_result, ap_rdbuff, ap_csw = 2, ap_tar;
#define STICKYERR 0x20u

/* The target */
#define FLASH_SIZE (128 * 1024) /* the medium-density die; the size register declares 64 kB */
#define FLASH_SIZE_KB 64
#define SRAM_SIZE (20 * 1024)
static uint8_t flash[FLASH_SIZE], sram[SRAM_SIZE], option_bytes[16];
static uint32_t fpec_acr, fpec_sr, fpec_cr, fpec_ar, key_step, optkey_step;
static int read_protected; /* OBR.RDPRT, loaded at reset */
static uint32_t dhcsr_ctrl, demcr, dbgmcu_cr;
static int halted, powered;

enum { CR_PG = 1, CR_PER = 2, CR_MER = 4, CR_OPTPG = 0x10, CR_OPTER = 0x20, CR_STRT = 0x40,
       CR_LOCK = 0x80, CR_OPTWRE = 0x200 };
enum { SR_PGERR = 4, SR_WRPRTERR = 0x10, SR_EOP = 0x20 };
#define KEY1 0x45670123u
#define KEY2 0xCDEF89ABu

static void system_reset(void)
{
    fpec_cr = CR_LOCK;
    fpec_sr = 0;
    key_step = optkey_step = 0;
    read_protected = option_bytes[0] != 0xA5;
    halted = (demcr & 1) && (dhcsr_ctrl & 1);
    dhcsr_ctrl = halted ? (dhcsr_ctrl | 2) : (dhcsr_ctrl & ~2u);
}

static void power_up(void)
{
    if (powered) return;
    powered = 1;
    memset(flash, 0xFF, sizeof flash);
    memset(option_bytes, 0xFF, sizeof option_bytes);
    option_bytes[0] = 0xA5;
    option_bytes[1] = 0x5A;
    system_reset();
}

static uint32_t get32(const uint8_t *p) { return p[0] | p[1] << 8 | p[2] << 16 | (uint32_t)p[3] << 24; }

/* Offset into the flash array of an address in flash or its alias at 0, or -1. */
static long flash_offset(uint32_t a)
{
    if (a < FLASH_SIZE) return a;
    if (a >= 0x08000000u && a < 0x08000000u + FLASH_SIZE) return a - 0x08000000u;
    return -1;
}

/* Reads the aligned word holding address a; returns 0, or -1 for a bus error. */
static int bus_read(uint32_t a, uint32_t *v)
{
    long f = flash_offset(a &= ~3u);
    *v = 0;
    if (f >= 0) {
        if (read_protected) return -1;
        *v = get32(flash + f);
    } else if (a >= 0x1FFFF000u && a < 0x1FFFF800u) {
        if (a == 0x1FFFF7E0u) *v = FLASH_SIZE_KB;
    } else if (a >= 0x1FFFF800u && a < 0x1FFFF810u) {
        *v = get32(option_bytes + (a - 0x1FFFF800u));
    } else if (a >= 0x20000000u && a < 0x20000000u + SRAM_SIZE) {
        *v = get32(sram + (a - 0x20000000u));
    } else if (a >= 0x40022000u && a < 0x40022400u) {
        switch (a & 0x3FF) {
        case 0x00: *v = fpec_acr; break;
        case 0x0C: *v = fpec_sr; break;
        case 0x10: *v = fpec_cr; break;
        case 0x14: *v = fpec_ar; break;
        case 0x1C: *v = (uint32_t)read_protected << 1 | (uint32_t)option_bytes[2] << 2; break;
        case 0x20: *v = 0xFFFFFFFFu; break;
        }
    } else if (a >= 0xE000E000u && a < 0xE000F000u) {
        if (a == 0xE000EDF0u) *v = dhcsr_ctrl | (halted ? 0x20000u : 0);
        if (a == 0xE000EDFCu) *v = demcr;
    } else if (a >= 0xE0042000u && a < 0xE0042400u) {
        if (a == 0xE0042004u) *v = dbgmcu_cr;
    } else {
        return -1;
    }
    return 0;
}

static void erase(uint8_t *p, size_t n) { memset(p, 0xFF, n); fpec_sr |= SR_EOP; }

static void fpec_write_cr(uint32_t v)
{
    if (fpec_cr & CR_LOCK) return;
    fpec_cr = (fpec_cr & CR_OPTWRE) | (v & (CR_PG | CR_PER | CR_MER | CR_OPTPG | CR_OPTER | CR_LOCK | 0x1400));
    if (v & CR_STRT) {
        long f = flash_offset(fpec_ar);
        if ((v & CR_PER) && f >= 0) erase(flash + (f & ~1023L), 1024);
        else if (v & CR_MER) erase(flash, sizeof flash);
        else if ((v & CR_OPTER) && (fpec_cr & CR_OPTWRE)) {
            if (read_protected) erase(flash, sizeof flash);
            erase(option_bytes, sizeof option_bytes);
        }
    }
    if (fpec_cr & CR_LOCK) fpec_cr &= ~CR_OPTWRE;
}

/* Writes the bytes of v that an access of size bytes at a carries; returns 0 or -1. */
static int bus_write(uint32_t a, int size, uint32_t v)
{
    long f = flash_offset(a);
    uint32_t lanes = size == 4 ? v : (v >> (a & 3) * 8) & (size == 2 ? 0xFFFFu : 0xFFu);
    if (f >= 0) {
        if (size != 2 || !(fpec_cr & CR_PG) || (fpec_cr & CR_LOCK)) { fpec_sr |= SR_PGERR; return 0; }
        if (flash[f & ~1L] != 0xFF || flash[f | 1] != 0xFF) { fpec_sr |= SR_PGERR; return 0; }
        flash[f & ~1L] = lanes & 0xFF;
        flash[f | 1] = lanes >> 8;
        fpec_sr |= SR_EOP;
    } else if (a >= 0x1FFFF000u && a < 0x1FFFF800u) {
        return 0;
    } else if (a >= 0x1FFFF800u && a < 0x1FFFF810u) {
        if (size == 2 && (fpec_cr & CR_OPTPG) && (fpec_cr & CR_OPTWRE) && !(fpec_cr & CR_LOCK)) {
            option_bytes[(a - 0x1FFFF800u) & ~1u] = lanes & 0xFF;
            option_bytes[(a - 0x1FFFF800u) | 1u] = ~lanes & 0xFF;
            fpec_sr |= SR_EOP;
        }
    } else if (a >= 0x20000000u && a < 0x20000000u + SRAM_SIZE) {
        for (int i = 0; i < size; i++) sram[(a & ~(uint32_t)(size - 1)) - 0x20000000u + i] = lanes >> 8 * i;
    } else if (a >= 0x40022000u && a < 0x40022400u) {
        switch (a & 0x3FC) {
        case 0x00: fpec_acr = v & 0x3F; break;
        case 0x04:
            if (key_step && v == KEY2) fpec_cr &= ~CR_LOCK;
            key_step = v == KEY1;
            break;
        case 0x08:
            if (optkey_step && v == KEY2) fpec_cr |= CR_OPTWRE;
            optkey_step = v == KEY1;
            break;
        case 0x0C: fpec_sr &= ~(v & (SR_PGERR | SR_WRPRTERR | SR_EOP)); break;
        case 0x10: fpec_write_cr(v); break;
        case 0x14: fpec_ar = v; break;
        }
    } else if (a >= 0xE000E000u && a < 0xE000F000u) {
        if (a == 0xE000EDF0u && (v >> 16) == 0xA05F) {
            dhcsr_ctrl = v & 0x2F;
            if (!(dhcsr_ctrl & 1)) dhcsr_ctrl &= ~2u;
            halted = (dhcsr_ctrl & 2) != 0;
        }
        if (a == 0xE000EDFCu) demcr = v;
    } else if (a >= 0xE0042000u && a < 0xE0042400u) {
        if (a == 0xE0042004u) dbgmcu_cr = v;
    } else {
        return -1;
    }
    return 0;
}

/* One DRW access at TAR, as CSW sets its size and address increment. */
static uint32_t drw_access(int rnw, uint32_t v)
{
    int size = 1 << (ap_csw & 7), inc = (ap_csw >> 4) & 3, count = (inc == 2 && size < 4) ? 4 / size : 1;
    uint32_t result = 0, word;
    if (size > 4) size = 4;
    for (int i = 0; i < count; i++) {
        uint32_t a = ap_tar, shift = (a & 3) * 8, mask = size == 4 ? 0xFFFFFFFFu : ((1u << size * 8) - 1) << shift;
        if (rnw ? bus_read(a, &word) : bus_write(a, size, v)) { dp_ctrl |= STICKYERR; return 0; }
        if (rnw) result |= word & mask;
        if (inc) ap_tar = (ap_tar & ~0xFFFu) | ((ap_tar + size) & 0xFFF);
    }
    return result;
}

/* The transaction of a DPACC or APACC scan, at its Update-DR. */
static void access_port(int ap, uint64_t scan)
{
    int rnw = scan & 1;
    uint32_t reg = (scan >> 1 & 3) << 2, v = (uint32_t)(scan >> 3);
    if (!ap) {
        if (rnw) read_result = reg == 4 ? dp_ctrl : reg == 8 ? dp_select : reg == 0xC ? ap_rdbuff : 0;
        else if (reg == 4) {
            dp_ctrl = (dp_ctrl & 0x32 & ~(v & 0x32)) | (v & 0x54FFFF0D);
            dp_ctrl |= (dp_ctrl & 0x54000000u) << 1;
        } else if (reg == 8) dp_select = v;
        return;
    }
    if ((dp_ctrl & STICKYERR) || (dp_select >> 24) != 0) {
        if (rnw) read_result = ap_rdbuff = 0;
        return;
    }
    reg |= dp_select & 0xF0;
    uint32_t r = 0;
    switch (reg) {
    case 0x00: if (rnw) r = ap_csw | 0x40; else ap_csw = v & 0xFF000F37; break;
    case 0x04: if (rnw) r = ap_tar; else ap_tar = v; break;
    case 0x0C: r = drw_access(rnw, v); break;
    case 0xFC: r = 0x14770011u; break;
    }
    if (rnw) read_result = ap_rdbuff = r;
}

/* Shifts nbits through the IR or DR path of the chain: captures, shifts, updates. */
static int shift_chain(int ir, int nbits, const uint8_t *in, uint8_t *out)
{
    uint8_t seq[128 + 8 * 512];
    int ld, lb;
    uint64_t cd, cb;
    if (nbits <= 0 || nbits > 8 * 512) return FTC_INVALID_NUMBER_BITS;
    if (ir) { ld = 4; cd = 1; lb = 5; cb = 1; }
    else {
        if (ir_dbg == DBG_IDCODE) { ld = 32; cd = DBG_IDCODE_VALUE; }
        else if (ir_dbg == DBG_DPACC || ir_dbg == DBG_APACC || ir_dbg == DBG_ABORT) { ld = 35; cd = (uint64_t)read_result << 3 | 2; }
        else { ld = 1; cd = 0; }
        if (ir_bsc == BSC_IDCODE) { lb = 32; cb = BSC_IDCODE_VALUE; } else { lb = 1; cb = 0; }
    }
    int total = ld + lb;
    for (int i = 0; i < ld; i++) seq[i] = cd >> i & 1;
    for (int i = 0; i < lb; i++) seq[ld + i] = cb >> i & 1;
    for (int i = 0; i < nbits; i++) seq[total + i] = in ? in[i / 8] >> i % 8 & 1 : 0;
    if (out) {
        memset(out, 0, (nbits + 7) / 8);
        for (int i = 0; i < nbits; i++) out[i / 8] |= seq[i] << i % 8;
    }
    uint64_t nd = 0, nb = 0;
    for (int i = 0; i < ld; i++) nd |= (uint64_t)seq[nbits + i] << i;
    for (int i = 0; i < lb; i++) nb |= (uint64_t)seq[nbits + ld + i] << i;
    if (ir) { ir_dbg = nd; ir_bsc = nb; }
    else if (ir_dbg == DBG_DPACC || ir_dbg == DBG_APACC) access_port(ir_dbg == DBG_APACC, nd);
    return FTC_SUCCESS;
}

static void reset_taps(void) { ir_dbg = DBG_IDCODE; ir_bsc = BSC_IDCODE; }

static int check(int handle) { power_up(); return open_handle != 0 && handle == open_handle ? FTC_SUCCESS : FTC_INVALID_HANDLE; }

/* Copies text and one NUL into a caller's buffer of size bytes, leaving the rest as it was. */
static void put_text(char *buf, int size, const char *text)
{
    int n = (int)strlen(text);
    if (n > size - 1) n = size - 1;
    memcpy(buf, text, n);
    buf[n] = 0;
}

int JTAG_GetDllVersion(char *version, int size)
{
    power_up();
    if (!version || size < 1) return FTC_NULL_POINTER;
    put_text(version, size, "2.0");
    return FTC_SUCCESS;
}

int JTAG_GetErrorCodeString(const char *language, int status, char *text, int size)
{
    if (!language || !text || size < 1) return FTC_NULL_POINTER;
    if (strcmp(language, "EN") != 0) return FTC_INVALID_LANGUAGE;
    if (status < 0 || status > FTC_INVALID_STATUS_CODE) return FTC_INVALID_STATUS_CODE;
    put_text(text, size, error_texts[status]);
    return FTC_SUCCESS;
}

int JTAG_GetNumDevices(int64_t *count)
{
    power_up();
    if (!count) return FTC_NULL_POINTER;
    *count = 1;
    return FTC_SUCCESS;
}

int JTAG_GetDeviceNameLocID(int index, char *name, int size, int64_t *location)
{
    if (!name || !location || size < 1) return FTC_NULL_POINTER;
    if (index != 0) return FTC_INVALID_DEVICE_INDEX;
    put_text(name, size, DEVICE_NAME);
    *location = LOCATION_ID;
    return FTC_SUCCESS;
}

int JTAG_OpenEx(const char *name, int location, int64_t *handle)
{
    power_up();
    if (!name || !handle) return FTC_NULL_POINTER;
    if (strcmp(name, DEVICE_NAME) != 0 || location != LOCATION_ID) return FTC_DEVICE_NOT_FOUND;
    if (open_handle) return FTC_DEVICE_IN_USE;
    *handle = open_handle = HANDLE;
    return FTC_SUCCESS;
}

int JTAG_Close(int handle)
{
    int status = check(handle);
    if (status == FTC_SUCCESS) open_handle = 0;
    return status;
}

int JTAG_InitDevice(int handle, int divisor)
{
    int status = check(handle);
    if (status != FTC_SUCCESS) return status;
    if (divisor < 0 || divisor > 65535) return FTC_INVALID_CLOCK_DIVISOR;
    reset_taps();
    return FTC_SUCCESS;
}

int JTAG_GetClock(int divisor, int64_t *hz)
{
    if (!hz) return FTC_NULL_POINTER;
    if (divisor < 0 || divisor > 65535) return FTC_INVALID_CLOCK_DIVISOR;
    *hz = BASE_CLOCK_HZ / ((1 + (int64_t)divisor) * 2);
    return FTC_SUCCESS;
}

int JTAG_SetClock(int handle, int divisor, int64_t *hz)
{
    int status = check(handle);
    return status != FTC_SUCCESS ? status : JTAG_GetClock(divisor, hz);
}

int JTAG_SetGPIOs(int handle, int32_t low_enable, gpio_t *low, int32_t high_enable, gpio_t *high)
{
    int status = check(handle);
    if (status != FTC_SUCCESS) return status;
    if (low_enable && low) {
        int srst = low->out3 && !low->high3;
        if (srst_low && !srst) system_reset();
        srst_low = srst;
    }
    if (high_enable && high) {
        int trst = high->out1 && !high->high1 && high->out3 && !high->high3;
        if (trst_low && !trst) reset_taps();
        trst_low = trst;
    }
    return FTC_SUCCESS;
}

int JTAG_Write(int handle, int32_t ir, int nbits, const uint8_t *data, int nbytes, int end_state)
{
    int status = check(handle);
    (void)end_state;
    if (status != FTC_SUCCESS) return status;
    if (!data) return FTC_NULL_POINTER;
    if (nbytes < (nbits + 7) / 8) return FTC_INVALID_NUMBER_BYTES;
    return shift_chain(ir, nbits, data, 0);
}

int JTAG_WriteRead(int handle, int32_t ir, int nbits, const uint8_t *data, int nbytes, uint8_t *read, int64_t *got, int end_state)
{
    int status = check(handle);
    (void)end_state;
    if (status != FTC_SUCCESS) return status;
    if (!data || !read || !got) return FTC_NULL_POINTER;
    if (nbytes < (nbits + 7) / 8) return FTC_INVALID_NUMBER_BYTES;
    status = shift_chain(ir, nbits, data, read);
    *got = status == FTC_SUCCESS ? (nbits + 7) / 8 : 0;
    return status;
}

int JTAG_ClearCmdSequence(void)
{
    read_count = 0;
    return FTC_SUCCESS;
}

int JTAG_AddReadCmd(int32_t ir, int nbits, int end_state)
{
    (void)end_state;
    if (nbits <= 0 || nbits > 8 * 512) return FTC_INVALID_NUMBER_BITS;
    if (read_count == MAX_READS) return FTC_TOO_MANY_COMMANDS;
    read_ir[read_count] = ir;
    read_bits[read_count++] = nbits;
    return FTC_SUCCESS;
}

int JTAG_ExecuteCmdSequence(int handle, uint8_t *read, int64_t *got)
{
    int status = check(handle);
    int64_t n = 0;
    if (status != FTC_SUCCESS) return status;
    if (!read || !got) return FTC_NULL_POINTER;
    for (int i = 0; i < read_count && status == FTC_SUCCESS; i++) {
        status = shift_chain(read_ir[i], read_bits[i], 0, read + n);
        n += (read_bits[i] + 7) / 8;
    }
    *got = n;
    return status;
}
