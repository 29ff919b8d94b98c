/*
 * Stand-in for the game, Midtown2.exe, on Linux: a plain process with zeroed read-write memory
 * over the game addresses that MM2HACK reads and writes, 0x400000 up to 0x800000, so that pointer
 * chains written with the memory inspector can point inside it. No game logic and no window; it
 * waits until it is ended.
 */
#include <stdio.h>
#include <sys/mman.h>
#include <unistd.h>

int main(void)
{
    void *want = (void *)0x400000;
    if (mmap(want, 0x400000, PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS | MAP_FIXED_NOREPLACE,
             -1, 0) != want) {
        perror("Midtown2 stand-in: mmap at 0x400000");
        return 1;
    }
    for (;;)
        pause();
}
