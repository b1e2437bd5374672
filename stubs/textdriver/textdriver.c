/* Stand-in for the Windows ODBC text driver "Microsoft Text-Treiber (*.txt; *.csv)".
 * SQLDriverConnect loads every *.txt and *.csv file of the folder named by dbq= into a fresh
 * SQLite database (a temp file): one table per file, named as the file, its columns from the
 * first row, every value as text (an empty value as NULL). Then it hands the connection to
 * Debian's SQLite ODBC driver (libsqlite3odbc), which this library is linked against and which
 * serves every other ODBC call. SQLPrepare and SQLExecDirect only bracket bare file names
 * (FROM IN_INST.txt), which SQLite would read as table "txt" of a schema "IN_INST". */
#define _GNU_SOURCE
#include <ctype.h>
#include <dirent.h>
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>
#include <sqlite3.h>
#include <sql.h>
#include <sqlext.h>

/* The SQLite ODBC driver's own function of that name (ours shadow them). */
static void *real(const char *name)
{
    static void *lib;
    if (!lib)
        lib = dlopen(SQLITEODBC, RTLD_NOW);
    return lib ? dlsym(lib, name) : NULL;
}

typedef struct { char *s; size_t n, cap; } buf;

static void put(buf *b, int c)
{
    if (b->n == b->cap)
        b->s = realloc(b->s, b->cap = b->cap * 2 + 256);
    b->s[b->n++] = (char)c;
}

/* Reads one record: comma-separated fields, a field may be "quoted" ("" is one quote; commas
 * and line breaks inside quotes are kept). Each field ends with a NUL in b, off[] holds where
 * they start. Returns the field count, 0 for an empty line, -1 at the end of the file. */
static int record(FILE *f, buf *b, size_t **off, int *cap)
{
    int c, n = 0, q = 0, start = 1;
    b->n = 0;
    while ((c = getc(f)) != EOF) {
        if (start) {
            if (n == *cap)
                *off = realloc(*off, (*cap = *cap * 2 + 16) * sizeof **off);
            (*off)[n++] = b->n;
            start = 0;
            if (c == '"') {
                q = 1;
                continue;
            }
        }
        if (q) {
            if (c != '"')
                put(b, c);
            else if ((c = getc(f)) == '"')
                put(b, c);
            else {
                q = 0;
                ungetc(c, f);
            }
        } else if (c == ',') {
            put(b, 0);
            start = 1;
        } else if (c == '\n')
            break;
        else if (c != '\r')
            put(b, c);
    }
    if (n == 0)
        return -1;
    put(b, 0);
    return n == 1 && b->n == 1 ? 0 : n;
}

/* Loads one file as table "name"; a file that cannot be made a table is left out. */
static void load(sqlite3 *db, const char *dir, const char *name)
{
    char *path = sqlite3_mprintf("%s/%s", dir, name);
    FILE *f = fopen(path, "rb");
    sqlite3_free(path);
    if (!f)
        return;
    if (getc(f) != 0xEF || getc(f) != 0xBB || getc(f) != 0xBF) /* UTF-8 BOM */
        rewind(f);
    buf b = {0};
    size_t *off = NULL;
    int cap = 0, cols, n, i;
    while ((cols = record(f, &b, &off, &cap)) == 0)
        ;
    sqlite3_stmt *ins = NULL;
    if (cols > 0) {
        sqlite3_str *create = sqlite3_str_new(db), *insert = sqlite3_str_new(db);
        sqlite3_str_appendf(create, "CREATE TABLE \"%w\"(", name);
        sqlite3_str_appendf(insert, "INSERT INTO \"%w\" VALUES(", name);
        for (i = 0; i < cols; i++) {
            if (b.s[off[i]])
                sqlite3_str_appendf(create, "%s\"%w\" TEXT COLLATE NOCASE", i ? "," : "", b.s + off[i]);
            else /* as the text driver names a column without a heading */
                sqlite3_str_appendf(create, "%s\"F%d\" TEXT COLLATE NOCASE", i ? "," : "", i + 1);
            sqlite3_str_appendall(insert, i ? ",?" : "?");
        }
        sqlite3_str_appendall(create, ")");
        sqlite3_str_appendall(insert, ")");
        char *ct = sqlite3_str_finish(create), *it = sqlite3_str_finish(insert);
        if (sqlite3_exec(db, ct, NULL, NULL, NULL) == SQLITE_OK)
            sqlite3_prepare_v2(db, it, -1, &ins, NULL);
        sqlite3_free(ct);
        sqlite3_free(it);
    }
    while (ins && (n = record(f, &b, &off, &cap)) >= 0) {
        if (n == 0)
            continue;
        for (i = 0; i < cols; i++)
            if (i < n && b.s[off[i]])
                sqlite3_bind_text(ins, i + 1, b.s + off[i], -1, SQLITE_TRANSIENT);
            else
                sqlite3_bind_null(ins, i + 1);
        sqlite3_step(ins);
        sqlite3_reset(ins);
    }
    sqlite3_finalize(ins);
    fclose(f);
    free(b.s);
    free(off);
}

/* The value of key k in a connection string "k=v;k={v};...", or NULL. */
static char *value(const char *cs, const char *k)
{
    while (*cs) {
        cs += strspn(cs, " ;");
        const char *eq = strchr(cs, '='), *v, *end;
        if (!eq)
            break;
        v = eq + 1;
        if (*v == '{') {
            end = strchr(++v, '}');
            if (!end)
                end = v + strlen(v);
        } else
            end = v + strcspn(v, ";");
        size_t n = eq - cs;
        while (n && cs[n - 1] == ' ')
            n--;
        if (n == strlen(k) && !strncasecmp(cs, k, n))
            return strndup(v, end - v);
        cs = end + strcspn(end, ";");
    }
    return NULL;
}

SQLRETURN SQL_API SQLDriverConnect(SQLHDBC dbc, SQLHWND win, SQLCHAR *in, SQLSMALLINT inlen,
                                   SQLCHAR *out, SQLSMALLINT outmax, SQLSMALLINT *outlen,
                                   SQLUSMALLINT completion)
{
    SQLRETURN (*connect)(SQLHDBC, SQLHWND, SQLCHAR *, SQLSMALLINT, SQLCHAR *, SQLSMALLINT,
                         SQLSMALLINT *, SQLUSMALLINT) = real("SQLDriverConnect");
    char *cs = strndup((char *)in, inlen == SQL_NTS ? strlen((char *)in) : (size_t)inlen);
    char *dir = value(cs, "dbq"), *p;
    const char *tmp = getenv("TMPDIR");
    char *file = sqlite3_mprintf("%s/textdriver-XXXXXX", tmp && *tmp ? tmp : "/tmp");
    int fd = mkstemp(file);
    for (p = dir; p && *p; p++)
        if (*p == '\\') /* a folder written the Windows way */
            *p = '/';
    DIR *d = dir ? opendir(dir) : NULL;
    sqlite3 *db = NULL;
    struct dirent *e;
    char *sqlite;
    SQLRETURN rc = SQL_ERROR;
    if (!connect || fd < 0)
        goto done;
    if (d && sqlite3_open(file, &db) == SQLITE_OK) {
        sqlite3_exec(db, "PRAGMA journal_mode=OFF;PRAGMA synchronous=OFF;BEGIN", NULL, NULL, NULL);
        while ((e = readdir(d))) {
            size_t n = strlen(e->d_name);
            if (n > 4 && (!strcasecmp(e->d_name + n - 4, ".txt") || !strcasecmp(e->d_name + n - 4, ".csv")))
                load(db, dir, e->d_name);
        }
        sqlite3_exec(db, "COMMIT", NULL, NULL, NULL);
        sqlite = sqlite3_mprintf("Database=%s;", file);
    } else /* no such folder: this connect fails and the SQLite driver reports it */
        sqlite = sqlite3_mprintf("Database=%s/;NoCreat=1", dir ? dir : "");
    sqlite3_close(db);
    rc = connect(dbc, win, (SQLCHAR *)sqlite, SQL_NTS, NULL, 0, NULL, SQL_DRIVER_NOPROMPT);
    sqlite3_free(sqlite);
    if (SQL_SUCCEEDED(rc) && out && outmax > 0) /* the caller's string, not the SQLite one */
        snprintf((char *)out, outmax, "%s", cs);
    if (SQL_SUCCEEDED(rc) && outlen)
        *outlen = (SQLSMALLINT)strlen(cs);
done:
    if (d)
        closedir(d);
    if (fd >= 0) {
        close(fd);
        unlink(file); /* an open connection keeps the data */
    }
    sqlite3_free(file);
    free(dir);
    free(cs);
    return rc;
}

/* Copies sql with every bare name ending in .txt or .csv put in brackets. */
static char *bracket(SQLCHAR *in, SQLINTEGER len)
{
    const char *s = (const char *)in;
    size_t n = len == SQL_NTS ? strlen(s) : (size_t)len, i = 0, j;
    char *o = malloc(2 * n + 1), *p = o;
    while (i < n) {
        char c = s[i];
        if (c == '\'' || c == '"' || c == '[' || c == '`') {
            char close = c == '[' ? ']' : c;
            *p++ = s[i++];
            while (i < n && s[i] != close)
                *p++ = s[i++];
            if (i < n)
                *p++ = s[i++];
        } else if ((isalnum((unsigned char)c) || c == '_') && (i == 0 || s[i - 1] != '.')) {
            for (j = i; j < n && (isalnum((unsigned char)s[j]) || s[j] == '_'); j++)
                ;
            int file = j + 4 <= n && (!strncasecmp(s + j, ".txt", 4) || !strncasecmp(s + j, ".csv", 4)) &&
                       (j + 4 == n || !(isalnum((unsigned char)s[j + 4]) || s[j + 4] == '_'));
            if (file)
                j += 4, *p++ = '[';
            memcpy(p, s + i, j - i);
            p += j - i;
            if (file)
                *p++ = ']';
            i = j;
        } else
            *p++ = s[i++];
    }
    *p = 0;
    return o;
}

SQLRETURN SQL_API SQLExecDirect(SQLHSTMT stmt, SQLCHAR *sql, SQLINTEGER len)
{
    SQLRETURN (*next)(SQLHSTMT, SQLCHAR *, SQLINTEGER) = real("SQLExecDirect");
    char *q = bracket(sql, len);
    SQLRETURN rc = next(stmt, (SQLCHAR *)q, SQL_NTS);
    free(q);
    return rc;
}

SQLRETURN SQL_API SQLPrepare(SQLHSTMT stmt, SQLCHAR *sql, SQLINTEGER len)
{
    SQLRETURN (*next)(SQLHSTMT, SQLCHAR *, SQLINTEGER) = real("SQLPrepare");
    char *q = bracket(sql, len);
    SQLRETURN rc = next(stmt, (SQLCHAR *)q, SQL_NTS);
    free(q);
    return rc;
}
