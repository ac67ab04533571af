/* Stand-in helper, not part of the real MessageTransceiver.dll: the address under which a process
 * holds a messaging name. Shared by the stub library libMessageTransceiver.so and the stand-in
 * measurement program me-standin. A name is held by a Unix-domain socket in the abstract namespace
 * whose address is a prefix followed by the name's UTF-16 code units. */
#ifndef TRANSCEIVER_ADDRESS_H
#define TRANSCEIVER_ADDRESS_H

#include <stddef.h>
#include <stdint.h>
#include <string.h>
#include <sys/socket.h>
#include <sys/un.h>

#define TRANSCEIVER_PREFIX "MessageTransceiver:"

/* Fills addr for the NUL-terminated UTF-16 name and returns the address length to pass to
 * bind or connect; a name too long for the address is cut short. */
static socklen_t transceiver_address(const uint16_t *name, struct sockaddr_un *addr)
{
    size_t used = 1 + sizeof TRANSCEIVER_PREFIX - 1;
    memset(addr, 0, sizeof *addr);
    addr->sun_family = AF_UNIX;
    memcpy(addr->sun_path + 1, TRANSCEIVER_PREFIX, sizeof TRANSCEIVER_PREFIX - 1);
    for (; *name && used + 2 <= sizeof addr->sun_path; name++, used += 2)
        memcpy(addr->sun_path + used, name, 2);
    return (socklen_t)(offsetof(struct sockaddr_un, sun_path) + used);
}

#endif
