/* Stand-in for the Windows library MessageTransceiver.dll, built as libMessageTransceiver.so so
 * that Mono loads it for the DllImports in src/MessageTransceiver.vb. Only the two entry points the
 * program calls are here. A process holds a name with a bound (not listening) socket; a process
 * that takes messages, such as stubs/me-standin, listens on it. A message is sent as UTF-16 code
 * units over one connection, the sender then shuts down its side and reads the answer, likewise
 * UTF-16, until the holder closes the connection. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include "transceiver_address.h"

static uint16_t *answer;

static size_t units(const uint16_t *text)
{
    size_t n = 0;
    while (text[n])
        n++;
    return n;
}

/* Holds myName for this process until it ends. Returns 0, or non-zero when the name is held
 * already or no socket can be made. */
int MessageTransceiver_StartW(const uint16_t *myName)
{
    struct sockaddr_un addr;
    socklen_t length = transceiver_address(myName, &addr);
    int fd = socket(AF_UNIX, SOCK_STREAM | SOCK_CLOEXEC, 0);
    if (fd < 0)
        return 1;
    if (bind(fd, (struct sockaddr *)&addr, length) != 0) {
        close(fd);
        return 1;
    }
    return 0;
}

/* Sends message to the holder of destination and waits for its answer. Returns the answer, valid
 * until the next call, with *result 0; or NULL with *result non-zero when nobody takes messages
 * under destination or the connection fails. */
uint16_t *MessageTransceiver_SendMessageBlockingW(const uint16_t *destination, const uint16_t *message, int *result)
{
    struct sockaddr_un addr;
    socklen_t length = transceiver_address(destination, &addr);
    size_t size = 0, capacity = 256;
    ssize_t n;
    const char *out = (const char *)message;
    size_t left = units(message) * 2;
    int fd;

    free(answer);
    answer = NULL;
    *result = 1;
    fd = socket(AF_UNIX, SOCK_STREAM | SOCK_CLOEXEC, 0);
    if (fd < 0)
        return NULL;
    if (connect(fd, (struct sockaddr *)&addr, length) != 0)
        goto fail;
    for (; left > 0; out += n, left -= (size_t)n)
        if ((n = send(fd, out, left, MSG_NOSIGNAL)) <= 0)
            goto fail;
    shutdown(fd, SHUT_WR);
    answer = malloc(capacity + 2);
    while (answer && (n = recv(fd, (char *)answer + size, capacity - size, 0)) > 0) {
        size += (size_t)n;
        if (size == capacity)
            answer = realloc(answer, (capacity *= 2) + 2);
    }
    if (!answer || n < 0)
        goto fail;
    close(fd);
    answer[size / 2] = 0;
    *result = 0;
    return answer;
fail:
    free(answer);
    answer = NULL;
    close(fd);
    return NULL;
}
