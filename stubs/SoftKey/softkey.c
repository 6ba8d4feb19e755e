/* Stand-in for the USB key's device (stubs/SoftKey): the Windows functions that 005's SoftKey/D8.vb declares
 * from kernel32, HID.dll and SetupApi.dll, for Mono on Linux (valrirel.dll.config maps the three names here).
 * There is no key and never will be: the HID device list is always empty and no device path opens, so FindD8
 * and every other key call return their own "not found" codes. Memory, string and semaphore calls do their
 * ordinary work. Built by `dotnet build` (SoftKey.targets) into out/libsoftkey.so. */
#include <errno.h>
#include <pthread.h>
#include <stdint.h>
#include <string.h>
#include <time.h>

#define ERROR_FILE_NOT_FOUND 2
#define ERROR_INVALID_HANDLE 6
#define ERROR_NO_MORE_ITEMS 259
#define WAIT_OBJECT_0 0
#define WAIT_TIMEOUT 258
#define WAIT_FAILED 0xFFFFFFFF
#define INFINITE 0xFFFFFFFF
#define HIDP_STATUS_INVALID_PREPARSED_DATA 0xC0110001
#define EMPTY_DEVICE_LIST ((intptr_t)0x5D11)

static __thread int last_error;

/* ---- kernel32: memory and strings ---- */
void RtlMoveMemory(void *dest, const void *src, int len) { if (len > 0) memmove(dest, src, (size_t)len); }
int lstrlenA(const char *s) { return s ? (int)strlen(s) : 0; }
/* Copies src into dest; dest is the caller's string buffer, so no more than its length is written. */
intptr_t lstrcpyA(char *dest, const char *src)
{
    if (!dest || !src) return 0;
    size_t room = strlen(dest), n = strlen(src);
    if (n > room) n = room;
    memcpy(dest, src, n); dest[n] = 0;
    return (intptr_t)dest;
}
int GetLastError(void) { return last_error; }

/* ---- kernel32: files (a key's device path is the only file D8 opens, and none exists) ---- */
intptr_t CreateFileA(const char *name, int access, int share, int security, int disposition, int flags, int templ)
{
    last_error = ERROR_FILE_NOT_FOUND;
    return -1;
}

/* ---- kernel32: named semaphores, shared within the process ---- */
#define MAX_SEM 64
static struct { char name[64]; int count, max; } sems[MAX_SEM];
static int nsem;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static pthread_cond_t changed = PTHREAD_COND_INITIALIZER;

intptr_t CreateSemaphoreA(int attributes, int initial, int maximum, const char *name)
{
    pthread_mutex_lock(&lock);
    int i = 0;
    if (name) { for (; i < nsem; i++) if (strncmp(sems[i].name, name, sizeof sems[i].name - 1) == 0) break; }
    else i = nsem;
    if (i == nsem && nsem < MAX_SEM)
    {
        if (name) strncpy(sems[i].name, name, sizeof sems[i].name - 1);
        sems[i].count = initial; sems[i].max = maximum; nsem++;
    }
    pthread_mutex_unlock(&lock);
    return i < MAX_SEM ? 0x5E00 + i : 0;
}
static int sem_index(intptr_t h) { int i = (int)(h - 0x5E00); return i >= 0 && i < nsem ? i : -1; }
int WaitForSingleObject(intptr_t h, unsigned int ms)
{
    pthread_mutex_lock(&lock);
    int i = sem_index(h);
    if (i < 0) { pthread_mutex_unlock(&lock); last_error = ERROR_INVALID_HANDLE; return (int)WAIT_FAILED; }
    struct timespec until;
    clock_gettime(CLOCK_REALTIME, &until);
    until.tv_sec += ms / 1000; until.tv_nsec += (long)(ms % 1000) * 1000000;
    if (until.tv_nsec >= 1000000000) { until.tv_sec++; until.tv_nsec -= 1000000000; }
    while (sems[i].count == 0)
    {
        if (ms == INFINITE) pthread_cond_wait(&changed, &lock);
        else if (pthread_cond_timedwait(&changed, &lock, &until) == ETIMEDOUT) { pthread_mutex_unlock(&lock); return WAIT_TIMEOUT; }
    }
    sems[i].count--;
    pthread_mutex_unlock(&lock);
    return WAIT_OBJECT_0;
}
int ReleaseSemaphore(intptr_t h, int n, int *previous)
{
    pthread_mutex_lock(&lock);
    int i = sem_index(h), ok = i >= 0 && n > 0 && sems[i].count + n <= sems[i].max;
    if (ok) { if (previous) *previous = sems[i].count; sems[i].count += n; pthread_cond_broadcast(&changed); }
    pthread_mutex_unlock(&lock);
    return ok;
}
/* Semaphores stay named for the life of the process; other handles need no closing. */
int CloseHandle(intptr_t h) { return 1; }

/* ---- HID.dll: no device handle is ever valid ---- */
typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;
int HidD_GetHidGuid(GUID *g)
{
    static const GUID hid = { 0x4D1E55B2, 0xF16F, 0x11CF, { 0x88, 0xCB, 0x00, 0x11, 0x11, 0x00, 0x00, 0x30 } };
    *g = hid;
    return 0;
}
int HidD_GetAttributes(int device, void *attributes) { last_error = ERROR_INVALID_HANDLE; return 0; }
int HidD_GetPreparsedData(intptr_t device, intptr_t *data) { *data = 0; last_error = ERROR_INVALID_HANDLE; return 0; }
unsigned int HidP_GetCaps(intptr_t data, void *caps) { return HIDP_STATUS_INVALID_PREPARSED_DATA; }
int HidD_FreePreparsedData(intptr_t data) { return 0; }
int HidD_SetFeature(intptr_t device, uint8_t *report, int length) { last_error = ERROR_INVALID_HANDLE; return 0; }
int HidD_GetFeature(intptr_t device, uint8_t *report, int length) { last_error = ERROR_INVALID_HANDLE; return 0; }

/* ---- SetupApi.dll: the list of present HID interfaces is empty ---- */
intptr_t SetupDiGetClassDevsA(GUID *guid, int enumerator, int parent, int flags) { return EMPTY_DEVICE_LIST; }
int SetupDiEnumDeviceInterfaces(intptr_t list, int info, GUID *guid, int index, void *data)
{
    last_error = ERROR_NO_MORE_ITEMS;
    return 0;
}
int SetupDiGetDeviceInterfaceDetailA(intptr_t list, void *data, void *detail, int size, int *required, int info)
{
    last_error = ERROR_NO_MORE_ITEMS;
    return 0;
}
int SetupDiDestroyDeviceInfoList(intptr_t list) { return list == EMPTY_DEVICE_LIST; }
