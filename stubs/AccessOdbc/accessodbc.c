/* Stand-in for the Microsoft Access ODBC driver ("Microsoft Access Driver (*.mdb)"): an ODBC driver that
 * takes the Access connection string's DBQ=<file> and hands the connection and everything after it on to
 * SQLite's ODBC driver (Debian's libsqliteodbc), so the database is an SQLite file of the run's own.
 * Only SQLDriverConnect is its own; every other ODBC call resolves to libsqlite3odbc, which it links. */
#include <dlfcn.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef short (*connect_fn)(void *, void *, unsigned char *, short, unsigned char *, short, short *, unsigned short);

short SQLDriverConnect(void *dbc, void *hwnd, unsigned char *in, short inLen, unsigned char *out,
                       short outMax, short *outLen, unsigned short completion)
{
    static connect_fn real;
    size_t n = inLen < 0 ? strlen((char *)in) : (size_t)inLen;
    char *conn = calloc(1, n + 16), *p;
    short rc;

    if (!real)
        real = (connect_fn)dlsym(dlopen("libsqlite3odbc.so", RTLD_LAZY), "SQLDriverConnect");
    memcpy(conn, in, n);
    /* Access names the database file DBQ, SQLite's driver Database. */
    for (p = conn; *p; p++) {
        if ((p == conn || p[-1] == ';') && strncasecmp(p, "DBQ=", 4) == 0) {
            memmove(p + 9, p + 4, strlen(p + 4) + 1);
            memcpy(p, "Database=", 9);
            break;
        }
    }
    rc = real(dbc, hwnd, (unsigned char *)conn, -3 /* SQL_NTS */, out, outMax, outLen, completion);
    free(conn);
    return rc;
}
