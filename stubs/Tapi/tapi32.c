/* Stand-in for Windows' tapi32.dll (TAPI 2.x), which Linux lacks: one simulated line device (id 0)
 * with one address. Built as libTapi32.so (the name Mono probes for "Tapi32.dll"), copied beside the
 * program. Call events go to the LINECALLBACK of lineInitializeExW, on the calling thread.
 * lineMakeCallW records the dialled number (printed, and read back by stub_dialled) and runs the call
 * through DIALTONE, RINGBACK, CONNECTED; lineDrop through DISCONNECTED, IDLE. An incoming call is rung
 * in by stub_ring(callerId), or by writing caller ids, one a line, into the file named by the
 * environment variable TAPI_STUB_RING (read and removed every 300 ms). */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <pthread.h>
typedef uint32_t DWORD;
typedef void (*LINECALLBACK)(uintptr_t hDevice, DWORD msg, uintptr_t inst, uintptr_t p1, uintptr_t p2, uintptr_t p3);
enum { LINE_CALLSTATE = 2, LINE_REPLY = 12, LINE_APPNEWCALL = 23 };
enum { IDLE = 0x1, OFFERING = 0x2, DIALTONE = 0x8, RINGBACK = 0x20, CONNECTED = 0x100, DISCONNECTED = 0x4000 };
#define ERR(x) ((int32_t)(0x80000000u | (x)))
#define BADDEVICEID ERR(0x02)
#define INVALAPPHANDLE ERR(0x14)
#define INVALCALLHANDLE ERR(0x18)
#define INVALLINEHANDLE ERR(0x2B)
#define STRUCTURETOOSMALL ERR(0x4D)
#define APP 0x1000
#define LINE 0x2000
#define NAME "Sim Line"

static LINECALLBACK callback;
static uintptr_t instance;
static int lineOpen;
static DWORD privileges;
static struct { uintptr_t h; char callerId[64]; } calls[16];
static DWORD nextCall = 0x3000, nextRequest = 1;
static char dialled[256];

/* writes an ASCII string as UTF-16 at *used; sets size and offset fields */
static void put(uint8_t *buf, DWORD *used, DWORD *size, DWORD *offset, const char *s) {
  DWORD n = (DWORD)strlen(s) + 1;
  *size = n * 2; *offset = *used;
  for (DWORD i = 0; i < n; i++) { buf[*used + 2 * i] = (uint8_t)s[i]; buf[*used + 2 * i + 1] = 0; }
  *used += n * 2;
}
/* the variable-size protocol: too small a buffer gets the fixed part and dwNeededSize only */
static int room(DWORD *d, DWORD fixed, DWORD needed) {
  if (d[0] < fixed) return 0;
  memset((uint8_t *)d + 12, 0, fixed - 12);
  d[1] = needed; d[2] = fixed;
  return d[0] >= needed;
}
static void state(uintptr_t call, DWORD s) { if (callback) callback(call, LINE_CALLSTATE, instance, s, 0, 0); }
static int findCall(uintptr_t h) { for (int i = 0; i < 16; i++) if (calls[i].h == h && h) return i; return -1; }
static uintptr_t newCall(const char *callerId) {
  for (int i = 0; i < 16; i++) if (!calls[i].h) {
    calls[i].h = nextCall++; snprintf(calls[i].callerId, sizeof calls[i].callerId, "%s", callerId);
    return calls[i].h;
  }
  return 0;
}

int32_t stub_ring(const char *callerId) {
  if (!lineOpen || !callback) return INVALLINEHANDLE;
  uintptr_t call = newCall(callerId);
  callback(LINE, LINE_APPNEWCALL, instance, 0, call, privileges);
  state(call, OFFERING);
  return 0;
}
const char *stub_dialled(void) { return dialled; }

/* Watches the ring file while the line is initialised; ends at lineShutdown so the program can exit. */
static int watching;
static void *watch(void *path) {
  for (;;) {
    usleep(300000);
    if (!callback) { watching = 0; free(path); return NULL; }
    FILE *f = fopen(path, "r");
    if (!f) continue;
    char id[64];
    unlink(path);
    while (fgets(id, sizeof id, f)) { id[strcspn(id, "\r\n")] = 0; stub_ring(id); }
    fclose(f);
  }
  return NULL;
}

int32_t lineInitializeExW(uintptr_t *app, void *inst, LINECALLBACK cb, const void *name, DWORD *numDevs, DWORD *apiVersion, void *params) {
  callback = cb; *app = APP; *numDevs = 1;
  const char *ring = getenv("TAPI_STUB_RING");
  pthread_t t;
  if (ring && *ring && !watching) watching = pthread_create(&t, NULL, watch, strdup(ring)) == 0;
  return 0;
}
int32_t lineShutdown(uintptr_t app) { if (app != APP) return INVALAPPHANDLE; callback = NULL; lineOpen = 0; return 0; }
int32_t lineNegotiateAPIVersion(uintptr_t app, DWORD dev, DWORD low, DWORD high, DWORD *version, DWORD *extId) {
  if (dev != 0) return BADDEVICEID;
  if (high < 0x00010004 || low > 0x00030000) return ERR(0x0C); /* INCOMPATIBLEAPIVERSION */
  *version = high > 0x00030000 ? 0x00030000 : high; memset(extId, 0, 16);
  return 0;
}
/* LINEDEVCAPS fixed part: 63 DWORDs, as Tapi2Lib's linedevcaps */
int32_t lineGetDevCapsW(uintptr_t app, DWORD dev, DWORD version, DWORD ext, DWORD *d) {
  if (dev != 0) return BADDEVICEID;
  DWORD fixed = 63 * 4, used = fixed;
  if (d[0] < fixed) return STRUCTURETOOSMALL;
  if (!room(d, fixed, fixed + 2 * (2 * sizeof NAME + sizeof "Sim Switch"))) return 0;
  put((uint8_t *)d, &used, &d[3], &d[4], NAME);
  put((uint8_t *)d, &used, &d[5], &d[6], "Sim Switch");
  d[7] = 100;
  put((uint8_t *)d, &used, &d[8], &d[9], NAME);
  d[10] = 3;          /* STRINGFORMAT_UNICODE */
  d[11] = 0x1;        /* ADDRESSID */
  d[12] = 1;          /* one address */
  d[13] = 0x1;        /* BEARERMODE_VOICE */
  d[14] = 64000;
  d[15] = 0x4;        /* INTERACTIVEVOICE */
  d[59] = 0x8;        /* LINEFEATURE_MAKECALL */
  d[2] = used;
  return 0;
}
/* LINEADDRESSCAPS fixed part: 31 DWORDs, as Tapi2Lib's lineaddresscaps */
int32_t lineGetAddressCapsW(uintptr_t app, DWORD dev, DWORD addr, DWORD version, DWORD ext, DWORD *d) {
  if (dev != 0 || addr != 0) return BADDEVICEID;
  DWORD fixed = 31 * 4, used = fixed;
  if (d[0] < fixed) return STRUCTURETOOSMALL;
  if (!room(d, fixed, fixed + 2 * sizeof "100")) return 0;
  d[3] = dev;
  put((uint8_t *)d, &used, &d[4], &d[5], "100");
  d[8] = 0x1;         /* ADDRESSSHARING_PRIVATE */
  d[26] = 0x20;       /* ADDRCAPFLAGS_DIALED */
  d[28] = 0x1; d[29] = 0x1; d[30] = 4;
  d[2] = used;
  return 0;
}
int32_t lineOpenW(uintptr_t app, DWORD dev, uintptr_t *line, DWORD version, DWORD ext, uintptr_t inst, DWORD priv, DWORD media, void *params) {
  if (app != APP) return INVALAPPHANDLE;
  if (dev != 0) return BADDEVICEID;
  instance = inst; privileges = priv; lineOpen = 1; *line = LINE;
  return 0;
}
int32_t lineClose(uintptr_t line) { if (line != LINE) return INVALLINEHANDLE; lineOpen = 0; return 0; }
int32_t lineConfigDialogW(DWORD dev, void *owner, const void *cls) { return dev == 0 ? 0 : BADDEVICEID; }
int32_t lineTranslateDialogW(uintptr_t app, DWORD dev, DWORD version, void *owner, const void *addr) { return dev == 0 ? 0 : BADDEVICEID; }

int32_t lineMakeCallW(uintptr_t line, uintptr_t *call, const uint16_t *number, DWORD country, void *params) {
  if (line != LINE || !lineOpen) return INVALLINEHANDLE;
  size_t i = 0;
  for (; number && number[i] && i < sizeof dialled - 1; i++) dialled[i] = (char)number[i];
  dialled[i] = 0;
  printf("tapi32 stand-in: dialling %s\n", dialled); fflush(stdout);
  *call = newCall("");
  DWORD request = nextRequest++;
  if (callback) callback(LINE, LINE_REPLY, instance, request, 0, 0);
  state(*call, DIALTONE); state(*call, RINGBACK); state(*call, CONNECTED);
  return (int32_t)request;
}
int32_t lineDrop(uintptr_t call, const void *info, DWORD size) {
  if (findCall(call) < 0) return INVALCALLHANDLE;
  state(call, DISCONNECTED); state(call, IDLE);
  return (int32_t)nextRequest++;
}
int32_t lineDeallocateCall(uintptr_t call) {
  int i = findCall(call);
  if (i < 0) return INVALCALLHANDLE;
  calls[i].h = 0;
  return 0;
}
/* LINECALLINFO: fixed part 74 DWORDs; dwCallerIDFlags, dwCallerIDSize, dwCallerIDOffset at DWORDs 27-29 */
int32_t lineGetCallInfoW(uintptr_t call, DWORD *d) {
  int i = findCall(call);
  if (i < 0) return INVALCALLHANDLE;
  DWORD fixed = 74 * 4, used = fixed;
  if (d[0] < fixed) return STRUCTURETOOSMALL;
  if (!room(d, fixed, fixed + 2 * (DWORD)(strlen(calls[i].callerId) + 1))) return 0;
  d[3] = LINE;
  if (*calls[i].callerId) { d[27] = 0x20; /* CALLPARTYID_ADDRESS */ put((uint8_t *)d, &used, &d[28], &d[29], calls[i].callerId); }
  else d[27] = 0x4;   /* CALLPARTYID_UNKNOWN */
  d[2] = used;
  return 0;
}
/* LINETRANSLATECAPS (11 DWORDs), one LINELOCATIONENTRY (17), one LINECARDENTRY (11), then the strings */
int32_t lineGetTranslateCapsW(uintptr_t app, DWORD version, DWORD *d) {
  if (app != APP) return INVALAPPHANDLE;
  DWORD fixed = 11 * 4, used = fixed + 17 * 4 + 11 * 4;
  if (d[0] < fixed) return STRUCTURETOOSMALL;
  if (!room(d, fixed, 400)) return 0;
  uint8_t *b = (uint8_t *)d;
  DWORD *loc = d + 11, *card = d + 28;
  d[3] = 1; d[4] = 17 * 4; d[5] = fixed; d[6] = 1;
  d[7] = 1; d[8] = 11 * 4; d[9] = fixed + 17 * 4; d[10] = 0;
  loc[0] = 1; put(b, &used, &loc[1], &loc[2], "Home");
  loc[3] = 49; put(b, &used, &loc[4], &loc[5], "89");
  loc[6] = 0; put(b, &used, &loc[7], &loc[8], "0");
  put(b, &used, &loc[9], &loc[10], "0");
  put(b, &used, &loc[11], &loc[12], "");
  loc[13] = 49; loc[14] = 0;
  put(b, &used, &loc[15], &loc[16], "");
  card[0] = 0; put(b, &used, &card[1], &card[2], "Direct Dial");
  card[3] = 0;
  put(b, &used, &card[4], &card[5], "G");
  put(b, &used, &card[6], &card[7], "0FG");
  put(b, &used, &card[8], &card[9], "00EFG");
  card[10] = 0x1;     /* LINECARDOPTION_PREDEFINED */
  d[2] = used;
  return 0;
}
