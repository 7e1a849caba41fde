/* Stand-in for the board's GPIO ("GPI0:") and ADC ("ADC0:") drivers that the forms reach
 * through CreateFile and DeviceIoControl in coredll.dll, the Windows CE core library. It is
 * not the board: it keeps pin configurations and levels in memory, takes button levels, ADC
 * values and the driver version from the text file named by DEVICE_INPUTS (read afresh on
 * each request), and logs each request to stderr. Build: gcc -shared -fPIC -o libcoredll.so coredll.c
 * Inputs file lines: "GPIO N 0 1" (port, pin, level), "ADC 0 512" (channel, value), "ADC version 3". */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define GPIO_HANDLE 1
#define ADC_HANDLE 2
#define PORTS 17
#define PINS 32
#define OUTPUT 0

static int32_t config[PORTS][PINS];
static int32_t level[PORTS][PINS];

/* Reads the inputs file for one GPIO level (kind 'G') or ADC value (kind 'A', channel -1 for
 * the version); gives fallback where the file, or a line for it, is missing. */
static int32_t input(char kind, int port, int number, int32_t fallback)
{
    const char *name = getenv("DEVICE_INPUTS");
    FILE *f = name ? fopen(name, "r") : NULL;
    char line[128], letter;
    int a, b;
    int32_t found = fallback;
    if (!f)
        return fallback;
    while (fgets(line, sizeof line, f)) {
        if (kind == 'G' && sscanf(line, "GPIO %c %d %d", &letter, &a, &b) == 3 &&
            letter - 'A' == port && a == number)
            found = b;
        else if (kind == 'A' && number < 0 && sscanf(line, "ADC version %d", &b) == 1)
            found = b;
        else if (kind == 'A' && number >= 0 && sscanf(line, "ADC %d %d", &a, &b) == 2 && a == number)
            found = b;
    }
    fclose(f);
    return found;
}

intptr_t CreateFile(const char *name, uint32_t access, uint32_t share, void *security,
                    uint32_t disposition, uint32_t flags, void *template_file)
{
    intptr_t handle = -1;
    if (name && strcmp(name, "GPI0:") == 0)
        handle = GPIO_HANDLE;
    else if (name && strcmp(name, "ADC0:") == 0)
        handle = ADC_HANDLE;
    fprintf(stderr, "CreateFile %s -> %ld\n", name ? name : "(null)", (long)handle);
    return handle;
}

static int32_t gpio(int32_t code, int32_t *in, int32_t size)
{
    static const char *levels[] = {"LOW", "HIGH"};
    int32_t port = in[0], pin = in[1];
    if (port < 0 || port >= PORTS || pin < 0 || pin >= PINS)
        return 0;
    if (code == 0x40000 && size >= 16) {
        config[port][pin] = in[2];
        level[port][pin] = in[3];
        fprintf(stderr, "GPIO port %c pin %d configured %s\n", 'A' + port, pin,
                in[2] == OUTPUT ? "as output" : "as input");
        return 1;
    }
    if (code == 0x40004 && size >= 12 && config[port][pin] == OUTPUT) {
        level[port][pin] = in[2];
        fprintf(stderr, "GPIO port %c pin %d set %s\n", 'A' + port, pin, levels[in[2] != 0]);
        return 1;
    }
    if (code == 0x40008 && size >= 12) {
        in[2] = config[port][pin] == OUTPUT ? level[port][pin] : input('G', port, pin, 0);
        fprintf(stderr, "GPIO port %c pin %d read %s\n", 'A' + port, pin, levels[in[2] != 0]);
        return 1;
    }
    return 0;
}

static int32_t adc(int32_t code, int32_t *in, int32_t size)
{
    if (size < 4)
        return 0;
    if (code == 0x40000) {
        in[0] = input('A', 0, -1, 1);
        fprintf(stderr, "ADC version %d\n", in[0]);
        return 1;
    }
    if (code == 0x4000C) {
        int32_t channel = in[0];
        in[0] = input('A', 0, channel, 0);
        fprintf(stderr, "ADC channel %d read %d\n", channel, in[0]);
        return 1;
    }
    return 0;
}

/* The forms give lpOutBuffer a size of 0 and read each result back out of the in-block. */
int32_t DeviceIoControl(int32_t device, int32_t code, void *in_buffer, int32_t in_size,
                        unsigned char *out_buffer, int32_t out_size, int32_t *returned,
                        void *overlapped)
{
    int32_t handled = 0;
    if (in_buffer && device == GPIO_HANDLE)
        handled = gpio(code, in_buffer, in_size);
    else if (in_buffer && device == ADC_HANDLE)
        handled = adc(code, in_buffer, in_size);
    if (!handled)
        fprintf(stderr, "DeviceIoControl handle %d code 0x%X not handled\n", device, code);
    if (returned)
        *returned = 0;
    return handled;
}
