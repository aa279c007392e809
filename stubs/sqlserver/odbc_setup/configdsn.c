/*
 * Stand-in for the setup half of SQL Server's ODBC driver on Windows (the ConfigDSN entry that
 * ODBCCP32's SQLConfigDataSource calls), for the "SQL Server" ODBC driver on this machine
 * (FreeTDS's libtdsodbc.so, registered in /etc/odbcinst.ini with Setup = this library).
 * Part of the SQL Server stand-in, see ../README.md.
 *
 * unixODBC's SQLConfigDataSource / SQLConfigDataSourceW (libodbcinst.so.2) load the driver's
 * Setup library and call ConfigDSN (or ConfigDSNW). This library adds, reconfigures or removes
 * a user DSN (~/.odbc.ini) or a system DSN (/etc/odbc.ini) with odbcinst's own profile
 * functions. Attributes come as "KEY=value\0KEY=value\0\0"; DSN= names the data source, every
 * other key is written as given, plus "Driver = <driver name>". FreeTDS-specific defaults the
 * caller did not give (TDS_Version, Port, ClientCharset) are added so the DSN works as written.
 *
 * Set CONFIGDSN_DEBUG=1 to get a line on stderr for each call.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <wchar.h>
#include <sql.h>
#include <sqlext.h>
#include <odbcinst.h>

#ifndef TRUE
#define TRUE 1
#endif
#ifndef FALSE
#define FALSE 0
#endif

#define TDS_VERSION_DEFAULT "7.4"
#define CLIENT_CHARSET_DEFAULT "UTF-8"
#define PORT_DEFAULT "1433"

static int debug_on(void)
{
    const char *d = getenv("CONFIGDSN_DEBUG");
    return d && *d && strcmp(d, "0") != 0;
}

/* Finds KEY in a double-NUL-terminated attribute list (case-insensitive); NULL when absent. */
static const char *attr_find(const char *attrs, const char *key)
{
    size_t klen = strlen(key);
    const char *p;
    if (!attrs)
        return NULL;
    for (p = attrs; *p; p += strlen(p) + 1) {
        if (strncasecmp(p, key, klen) == 0 && p[klen] == '=')
            return p + klen + 1;
    }
    return NULL;
}

static void trim_copy(char *dst, size_t size, const char *src, size_t len)
{
    while (len && (*src == ' ' || *src == '\t')) {
        src++;
        len--;
    }
    while (len && (src[len - 1] == ' ' || src[len - 1] == '\t'))
        len--;
    if (len >= size)
        len = size - 1;
    memcpy(dst, src, len);
    dst[len] = '\0';
}

static BOOL write_dsn(const char *driver, const char *attrs, const char *dsn)
{
    const char *p;
    char key[256], value[1024];

    /* Writes "[dsn]" with "Driver = <driver>" (replacing any earlier section of that name). */
    if (!SQLWriteDSNToIni(dsn, driver))
        return FALSE;
    for (p = attrs; *p; p += strlen(p) + 1) {
        const char *eq = strchr(p, '=');
        if (!eq)
            continue;
        trim_copy(key, sizeof key, p, (size_t)(eq - p));
        trim_copy(value, sizeof value, eq + 1, strlen(eq + 1));
        if (!key[0] || strcasecmp(key, "DSN") == 0 || strcasecmp(key, "Driver") == 0)
            continue;
        if (!SQLWritePrivateProfileString(dsn, key, value, "ODBC.INI"))
            return FALSE;
    }
    if (!attr_find(attrs, "TDS_Version"))
        SQLWritePrivateProfileString(dsn, "TDS_Version", TDS_VERSION_DEFAULT, "ODBC.INI");
    if (!attr_find(attrs, "Port"))
        SQLWritePrivateProfileString(dsn, "Port", PORT_DEFAULT, "ODBC.INI");
    if (!attr_find(attrs, "ClientCharset"))
        SQLWritePrivateProfileString(dsn, "ClientCharset", CLIENT_CHARSET_DEFAULT, "ODBC.INI");
    return TRUE;
}

BOOL INSTAPI ConfigDSN(HWND hwnd, WORD request, LPCSTR driver, LPCSTR attributes)
{
    char dsn[256];
    const char *v = attr_find(attributes, "DSN");
    UWORD mode, saved;
    BOOL ok = FALSE;

    (void)hwnd;
    if (debug_on())
        fprintf(stderr, "configdsn: ConfigDSN request=%u driver=%s dsn=%s\n", (unsigned)request,
                driver ? driver : "(null)", v ? v : "(none)");
    if (!v)
        return FALSE;
    trim_copy(dsn, sizeof dsn, v, strlen(v));
    if (!dsn[0])
        return FALSE;

    /* unixODBC's SQLConfigDataSource turns ODBC_*_SYS_DSN into the plain request after setting
     * the config mode to ODBC_SYSTEM_DSN, so for a plain request the caller's mode decides
     * (user DSN when it is ODBC_BOTH_DSN). */
    if (!SQLGetConfigMode(&saved))
        saved = ODBC_BOTH_DSN;
    switch (request) {
    case ODBC_ADD_DSN:
    case ODBC_CONFIG_DSN:
    case ODBC_REMOVE_DSN:
        mode = saved == ODBC_SYSTEM_DSN ? ODBC_SYSTEM_DSN : ODBC_USER_DSN;
        break;
    case ODBC_ADD_SYS_DSN:
    case ODBC_CONFIG_SYS_DSN:
    case ODBC_REMOVE_SYS_DSN:
        mode = ODBC_SYSTEM_DSN;
        break;
    default:
        return FALSE;
    }
    if (!SQLSetConfigMode(mode))
        return FALSE;

    switch (request) {
    case ODBC_ADD_DSN:
    case ODBC_ADD_SYS_DSN:
    case ODBC_CONFIG_DSN:
    case ODBC_CONFIG_SYS_DSN:
        ok = write_dsn(driver && *driver ? driver : "SQL Server", attributes, dsn);
        break;
    case ODBC_REMOVE_DSN:
    case ODBC_REMOVE_SYS_DSN:
        ok = SQLRemoveDSNFromIni(dsn);
        break;
    }
    SQLSetConfigMode(saved);
    if (debug_on())
        fprintf(stderr, "configdsn: %s DSN -> %s\n", mode == ODBC_SYSTEM_DSN ? "system" : "user",
                ok ? "TRUE" : "FALSE");
    return ok;
}

/* Wide entry: converts to UTF-8 (attribute lists keep their NUL separators) and calls ConfigDSN. */
static char *narrow(const SQLWCHAR *w, int list)
{
    size_t n = 0, i, o = 0;
    char *out;
    if (!w)
        return NULL;
    if (list && !w[0]) {
        n = 2;
    } else if (list) {
        while (w[n] || w[n + 1])
            n++;
        n += 2;
    } else {
        while (w[n])
            n++;
        n += 1;
    }
    out = malloc(n * 4 + 2);
    if (!out)
        return NULL;
    for (i = 0; i < n; i++) {
        unsigned int c = w[i];
        if (c >= 0xD800 && c < 0xDC00 && i + 1 < n && w[i + 1] >= 0xDC00 && w[i + 1] < 0xE000) {
            c = 0x10000 + ((c - 0xD800) << 10) + (w[i + 1] - 0xDC00);
            i++;
        }
        if (c < 0x80) {
            out[o++] = (char)c;
        } else if (c < 0x800) {
            out[o++] = (char)(0xC0 | (c >> 6));
            out[o++] = (char)(0x80 | (c & 0x3F));
        } else if (c < 0x10000) {
            out[o++] = (char)(0xE0 | (c >> 12));
            out[o++] = (char)(0x80 | ((c >> 6) & 0x3F));
            out[o++] = (char)(0x80 | (c & 0x3F));
        } else {
            out[o++] = (char)(0xF0 | (c >> 18));
            out[o++] = (char)(0x80 | ((c >> 12) & 0x3F));
            out[o++] = (char)(0x80 | ((c >> 6) & 0x3F));
            out[o++] = (char)(0x80 | (c & 0x3F));
        }
    }
    out[o] = '\0';
    return out;
}

BOOL INSTAPI ConfigDSNW(HWND hwnd, WORD request, LPCWSTR driver, LPCWSTR attributes)
{
    char *d = narrow((const SQLWCHAR *)driver, 0);
    char *a = narrow((const SQLWCHAR *)attributes, 1);
    BOOL ok;
    if (debug_on())
        fprintf(stderr, "configdsn: ConfigDSNW request=%u\n", (unsigned)request);
    ok = a ? ConfigDSN(hwnd, request, d, a) : FALSE;
    free(d);
    free(a);
    return ok;
}

/* Driver-level setup requests (SQLConfigDriver): nothing to do for this driver. */
BOOL INSTAPI ConfigDriver(HWND hwnd, WORD request, LPCSTR driver, LPCSTR args, LPSTR msg,
                          WORD msgmax, WORD *msgout)
{
    (void)hwnd; (void)request; (void)driver; (void)args;
    if (msg && msgmax)
        msg[0] = '\0';
    if (msgout)
        *msgout = 0;
    return TRUE;
}
