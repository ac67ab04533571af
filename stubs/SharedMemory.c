/* Stand-in for the Windows library SharedMemory.dll, built as libSharedMemory.so so that Mono loads
 * it for the DllImports in src/SharedMemory.vb. Only the two entry points the program calls are
 * here. A named block is a POSIX shared memory object: the name, such as Local\Abort, becomes
 * /Local\Abort, so any process on this machine can open it by the same name. */
#include <fcntl.h>
#include <stdio.h>
#include <string.h>
#include <sys/mman.h>
#include <sys/stat.h>
#include <unistd.h>

static int open_block(const char *filename, int flags)
{
    char name[256];
    if (snprintf(name, sizeof name, "/%s", filename) >= (int)sizeof name)
        return -1;
    return shm_open(name, flags, 0600);
}

/* Creates (or opens) the named block of length bytes and keeps it open for the life of the
 * process. Returns its handle with *result 0, or 0 with *result non-zero on failure. */
int SharedMemory_StartSharingA(const char *filename, int length, int *result)
{
    int fd = open_block(filename, O_RDWR | O_CREAT);
    *result = 1;
    if (fd < 0)
        return 0;
    if (ftruncate(fd, length) != 0) {
        close(fd);
        return 0;
    }
    *result = 0;
    return fd;
}

/* Copies length bytes of contents to the start of the named block, no more than the block holds.
 * Returns the count written, or -1 when there is no such block. */
int SharedMemory_ShareA(const char *filename, const unsigned char *contents, int length)
{
    struct stat block;
    void *start;
    int fd = open_block(filename, O_RDWR);
    if (fd < 0)
        return -1;
    if (fstat(fd, &block) != 0
        || (start = mmap(NULL, (size_t)block.st_size, PROT_READ | PROT_WRITE, MAP_SHARED, fd, 0)) == MAP_FAILED) {
        close(fd);
        return -1;
    }
    if (length > block.st_size)
        length = (int)block.st_size;
    if (length > 0)
        memcpy(start, contents, (size_t)length);
    munmap(start, (size_t)block.st_size);
    close(fd);
    return length < 0 ? 0 : length;
}
