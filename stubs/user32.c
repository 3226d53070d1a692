/* Stand-in for the Windows DLL user32, for running ScreenOverlay under Mono on Linux.
   It keeps the extended-style values that Form2 sets and reads, by window handle and index;
   it does not make any window click-through. Build: gcc -shared -fPIC -o libuser32.so user32.c */
#include <stdint.h>
#include <stdlib.h>

struct entry { void *hwnd; int32_t index, value; struct entry *next; };
static struct entry *entries;

static struct entry *find(void *hwnd, int32_t index, int create)
{
    struct entry *e;
    for (e = entries; e; e = e->next)
        if (e->hwnd == hwnd && e->index == index)
            return e;
    if (!create || !(e = calloc(1, sizeof *e)))
        return NULL;
    e->hwnd = hwnd;
    e->index = index;
    e->next = entries;
    return entries = e;
}

int32_t GetWindowLongA(void *hwnd, int32_t index)
{
    struct entry *e = find(hwnd, index, 0);
    return e ? e->value : 0;
}

int32_t SetWindowLongA(void *hwnd, int32_t index, int32_t value)
{
    struct entry *e = find(hwnd, index, 1);
    int32_t previous;
    if (!e)
        return 0;
    previous = e->value;
    e->value = value;
    return previous;
}
