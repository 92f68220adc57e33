/* Stand-in for Windows' oleaut32.dll (OLE Automation), which Mono on Linux lacks: the one function the
 * program declares, SystemTimeToVariantTime. Built as liboleaut32.so beside libole32.so.
 * An OLE Automation date counts days from 30 December 1899; the fraction is the time of day. */
#include <stdint.h>

typedef struct { uint16_t wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds; } SYSTEMTIME;

static long days_from_civil(long y, unsigned m, unsigned d) {
  y -= m <= 2;
  long era = (y >= 0 ? y : y - 399) / 400;
  unsigned yoe = (unsigned)(y - era * 400);
  unsigned doy = (153 * (m + (m > 2 ? -3 : 9)) + 2) / 5 + d - 1;
  unsigned doe = yoe * 365 + yoe / 4 - yoe / 100 + doy;
  return era * 146097 + (long)doe - 719468;
}

int SystemTimeToVariantTime(const SYSTEMTIME *st, double *vtime) {
  if (st->wYear < 100 || st->wYear > 9999 || st->wMonth < 1 || st->wMonth > 12 || st->wDay < 1 || st->wDay > 31 ||
      st->wHour > 23 || st->wMinute > 59 || st->wSecond > 59)
    return 0;
  double days = (double)(days_from_civil(st->wYear, st->wMonth, st->wDay) - days_from_civil(1899, 12, 30));
  double time = (st->wHour * 3600.0 + st->wMinute * 60.0 + st->wSecond) / 86400.0;
  *vtime = days >= 0 ? days + time : days - time;
  return 1;
}
