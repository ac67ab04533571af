/* Stand-in for the measurement program "ME", the host program that the remote controller commands.
 * It is not that program: it holds a messaging name the way stubs/MessageTransceiver.c does, answers
 * one message at a time, "measures" by waiting, and saves what it kept about the last measurement
 * as text.
 *   me-standin [NAME [MEASURE_MS]]   (defaults: ME 3000)
 * WinMsgScript::doMeasurement()   measures for MEASURE_MS, looking at the abort channel every 100 ms;
 *                                 answers OK, or ABORTED when [CANCEL] was written to the channel.
 * WinMsgScript::saveData("PATH")  writes the last measurement to PATH and answers OK.
 * Anything else, or a failure, is answered with a text that starts with ERROR. */
#include <errno.h>
#include <fcntl.h>
#include <iconv.h>
#include <signal.h>
#include <stdio.h>
#include <stdlib.h>
#include <sys/mman.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>
#include "transceiver_address.h"

/* The abort channel that src/FormRemoteController.vb opens and writes to, as stubs/SharedMemory.c
 * names it. */
#define ABORT_CHANNEL "/Local\\PrideTix_PluginWinMsgRemoteScriptingME_Abort"
#define CANCEL "[CANCEL]"
#define SAVE_PREFIX "WinMsgScript::saveData(\""
#define SAVE_SUFFIX "\")"

static struct {
    int number;
    time_t started;
    long ran_ms;
} measurement;

/* Converts length bytes of text between encodings. Returns a NUL-terminated (two NUL bytes) copy
 * that the caller frees, and its length in *converted; NULL when the text does not convert. */
static char *convert(const char *to, const char *from, const char *text, size_t length, size_t *converted)
{
    iconv_t cd = iconv_open(to, from);
    size_t size = length * 2 + 4, left = size - 2;
    char *out = malloc(size), *end = out;
    char *in = (char *)text;
    if (cd == (iconv_t)-1 || !out || iconv(cd, &in, &length, &end, &left) == (size_t)-1) {
        free(out);
        out = NULL;
    } else {
        end[0] = end[1] = 0;
        *converted = (size_t)(end - out);
    }
    if (cd != (iconv_t)-1)
        iconv_close(cd);
    return out;
}

/* Returns 1 when the abort channel holds [CANCEL], and then clears it. */
static int cancelled(void)
{
    struct stat block;
    unsigned char *start;
    int found = 0, fd = shm_open(ABORT_CHANNEL, O_RDWR, 0);
    if (fd < 0)
        return 0;
    if (fstat(fd, &block) == 0 && block.st_size >= (off_t)strlen(CANCEL)
        && (start = mmap(NULL, (size_t)block.st_size, PROT_READ | PROT_WRITE, MAP_SHARED, fd, 0)) != MAP_FAILED) {
        found = memcmp(start, CANCEL, strlen(CANCEL)) == 0;
        if (found)
            memset(start, 0, strlen(CANCEL));
        munmap(start, (size_t)block.st_size);
    }
    close(fd);
    return found;
}

static const char *measure(long measure_ms)
{
    struct timespec tick = {0, 100 * 1000 * 1000};
    time_t started = time(NULL);
    long ran_ms;
    cancelled(); /* a [CANCEL] written while nothing ran does not abort this measurement */
    for (ran_ms = 0; ran_ms < measure_ms; ran_ms += 100) {
        nanosleep(&tick, NULL);
        if (cancelled())
            return "ABORTED";
    }
    measurement.number++;
    measurement.started = started;
    measurement.ran_ms = ran_ms;
    return "OK";
}

static const char *save(const char *path, char *reply, size_t size)
{
    char started[32];
    FILE *file;
    if (measurement.number == 0)
        return "ERROR: no measurement has been taken";
    strftime(started, sizeof started, "%Y-%m-%d %H:%M:%S", localtime(&measurement.started));
    if ((file = fopen(path, "w"))) {
        fprintf(file, "measurement %d\nstarted %s\nduration_ms %ld\n", measurement.number, started, measurement.ran_ms);
        if (fclose(file) == 0)
            return "OK";
    }
    snprintf(reply, size, "ERROR: cannot write %s: %s", path, strerror(errno));
    return reply;
}

static const char *answer(char *command, long measure_ms, char *reply, size_t size)
{
    size_t length = strlen(command);
    if (strcmp(command, "WinMsgScript::doMeasurement()") == 0)
        return measure(measure_ms);
    if (length >= strlen(SAVE_PREFIX) + strlen(SAVE_SUFFIX)
        && strncmp(command, SAVE_PREFIX, strlen(SAVE_PREFIX)) == 0
        && strcmp(command + length - strlen(SAVE_SUFFIX), SAVE_SUFFIX) == 0) {
        command[length - strlen(SAVE_SUFFIX)] = 0;
        return save(command + strlen(SAVE_PREFIX), reply, size);
    }
    snprintf(reply, size, "ERROR: unknown command: %s", command);
    return reply;
}

int main(int argc, char **argv)
{
    const char *name = argc > 1 ? argv[1] : "ME";
    long measure_ms = argc > 2 ? atol(argv[2]) : 3000;
    struct sockaddr_un addr;
    size_t length;
    uint16_t *wide = (uint16_t *)convert("UTF-16LE", "UTF-8", name, strlen(name), &length);
    int fd = socket(AF_UNIX, SOCK_STREAM | SOCK_CLOEXEC, 0);

    if (!wide || fd < 0 || bind(fd, (struct sockaddr *)&addr, transceiver_address(wide, &addr)) != 0
        || listen(fd, 8) != 0) {
        fprintf(stderr, "me-standin: cannot hold the name %s: %s\n", name, strerror(errno));
        return 1;
    }
    signal(SIGPIPE, SIG_IGN);
    setvbuf(stdout, NULL, _IOLBF, 0); /* each line shows at once, also when stdout is a file */
    printf("me-standin: holding %s, measuring for %ld ms\n", name, measure_ms);
    for (;;) {
        char message[8192], reply[8400], *command, *out;
        size_t size = 0, sent;
        ssize_t n = 0;
        const char *text;
        int client = accept(fd, NULL, NULL);
        if (client < 0)
            continue;
        while (size < sizeof message && (n = recv(client, message + size, sizeof message - size, 0)) > 0)
            size += (size_t)n;
        command = n < 0 ? NULL : convert("UTF-8", "UTF-16LE", message, size & ~(size_t)1, &length);
        printf("me-standin: <- %s\n", command ? command : "?");
        text = command ? answer(command, measure_ms, reply, sizeof reply) : "ERROR: unreadable message";
        printf("me-standin: -> %s\n", text);
        if ((out = convert("UTF-16LE", "UTF-8", text, strlen(text), &length)))
            for (sent = 0; sent < length && (n = send(client, out + sent, length - sent, 0)) > 0; sent += (size_t)n)
                ;
        free(out);
        free(command);
        close(client);
    }
}
