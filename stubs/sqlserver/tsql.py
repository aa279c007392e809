# Stand-in for SQL Server's T-SQL front end (part of the SQL Server stand-in, see README.md).
# It rewrites only the T-SQL forms the project's own SQL uses and PostgreSQL cannot parse:
# [name] quoting, N'...' literals, dateadd/datediff/datepart with a bare unit keyword, @@ variables,
# @name parameters (turned into psycopg2 placeholders), SELECT TOP n, and it splits a batch into
# statements and recognises IF ... ELSE, USE, SET <option>, RESTORE/BACKUP DATABASE, transactions.
# Everything else is handed to PostgreSQL unchanged; compat.sql gives PostgreSQL the functions and
# operators it can simply be given (isnull, text + text, serverproperty, ...).

import re

__all__ = ["lex", "render", "split_statements", "classify", "translate", "Token"]


class Token(object):
    __slots__ = ("kind", "text")

    def __init__(self, kind, text):
        self.kind = kind      # ws comment str qid bid word num var sysvar qmark op lp rp comma semi
        self.text = text

    def __repr__(self):
        return "%s:%r" % (self.kind, self.text)

    def up(self):
        return self.text.upper() if self.kind == "word" else None


_WORD_START = re.compile(r"[A-Za-z_#\u0080-\uffff]")
_WORD = re.compile(r"[A-Za-z0-9_#$\u0080-\uffff]*")
_NUM = re.compile(r"0x[0-9A-Fa-f]*|(\d+\.?\d*|\.\d+)([eE][+-]?\d+)?")
_PUNCT = {"?": "qmark", "(": "lp", ")": "rp", ",": "comma", ";": "semi"}
_OPS2 = ("<=", ">=", "<>", "!=", "!<", "!>", "::", "||", "+=", "-=", "*=", "/=")


def _read_quoted(sql, i, close):
    """Reads a quoted run starting at sql[i] (the opening char); a doubled closing char escapes.
    Returns the index after the closing char (or len(sql) when unterminated)."""
    n = len(sql)
    j = i + 1
    while j < n:
        if sql[j] == close:
            if j + 1 < n and sql[j + 1] == close:
                j += 2
                continue
            return j + 1
        j += 1
    return n


def lex(sql):
    toks = []
    i, n = 0, len(sql)
    while i < n:
        c = sql[i]
        if c in " \t\r\n\f\v":
            j = i
            while j < n and sql[j] in " \t\r\n\f\v":
                j += 1
            toks.append(Token("ws", sql[i:j]))
            i = j
        elif c == "-" and sql.startswith("--", i):
            j = sql.find("\n", i)
            j = n if j < 0 else j
            toks.append(Token("comment", sql[i:j]))
            i = j
        elif c == "/" and sql.startswith("/*", i):
            depth, j = 1, i + 2
            while j < n and depth:
                if sql.startswith("/*", j):
                    depth += 1
                    j += 2
                elif sql.startswith("*/", j):
                    depth -= 1
                    j += 2
                else:
                    j += 1
            toks.append(Token("comment", sql[i:j]))
            i = j
        elif c == "'":
            j = _read_quoted(sql, i, "'")
            toks.append(Token("str", sql[i:j]))
            i = j
        elif c in "Nn" and i + 1 < n and sql[i + 1] == "'":
            # N'...' (national literal): PostgreSQL would type it bpchar; a plain literal is closer.
            j = _read_quoted(sql, i + 1, "'")
            toks.append(Token("str", sql[i + 1:j]))
            i = j
        elif c == '"':
            j = _read_quoted(sql, i, '"')
            toks.append(Token("qid", sql[i:j]))
            i = j
        elif c == "[":
            j = _read_quoted(sql, i, "]")
            toks.append(Token("bid", sql[i:j]))
            i = j
        elif c == "@":
            if sql.startswith("@@", i):
                m = _WORD.match(sql, i + 2)
                toks.append(Token("sysvar", sql[i:m.end()]))
                i = m.end()
            else:
                m = _WORD.match(sql, i + 1)
                toks.append(Token("var", sql[i:m.end()]))
                i = m.end()
        elif c.isdigit() or (c == "." and i + 1 < n and sql[i + 1].isdigit()):
            m = _NUM.match(sql, i)
            toks.append(Token("num", m.group(0)))
            i = m.end()
        elif _WORD_START.match(c):
            m = _WORD.match(sql, i + 1)
            toks.append(Token("word", sql[i:m.end()]))
            i = m.end()
        elif c in _PUNCT:
            toks.append(Token(_PUNCT[c], c))
            i += 1
        else:
            two = sql[i:i + 2]
            if two in _OPS2:
                toks.append(Token("op", two))
                i += 2
            else:
                toks.append(Token("op", c))
                i += 1
    return toks


def render(toks):
    return "".join(t.text for t in toks)


def _sig(toks):
    """Indexes of the significant tokens (not whitespace or comments)."""
    return [i for i, t in enumerate(toks) if t.kind not in ("ws", "comment")]


def strip_tokens(toks):
    s = _sig(toks)
    if not s:
        return []
    return toks[s[0]:s[-1] + 1]


_NOT_BLOCK_AFTER_BEGIN = {"TRAN", "TRANSACTION", "WORK", "DISTRIBUTED"}


def _block_delta(toks, i):
    """+1 for a token opening a CASE or BEGIN block, -1 for END, else 0."""
    t = toks[i]
    if t.kind != "word":
        return 0
    u = t.text.upper()
    if u == "CASE":
        return 1
    if u == "END":
        return -1
    if u == "BEGIN":
        nxt = _next_sig(toks, i)
        if nxt is not None and toks[nxt].up() in _NOT_BLOCK_AFTER_BEGIN:
            return 0
        if nxt is None or toks[nxt].kind == "semi":
            return 0      # PostgreSQL-style "BEGIN;" starts a transaction
        return 1
    return 0


def _next_sig(toks, i):
    for j in range(i + 1, len(toks)):
        if toks[j].kind not in ("ws", "comment"):
            return j
    return None


def _is_go(toks, i):
    """GO alone on its line (sqlcmd's batch separator)."""
    if toks[i].up() != "GO":
        return False
    before = toks[i - 1] if i > 0 else None
    after = toks[i + 1] if i + 1 < len(toks) else None
    ok_before = before is None or (before.kind == "ws" and "\n" in before.text)
    ok_after = after is None or (after.kind == "ws" and "\n" in after.text) or \
        (after.kind == "semi")
    return ok_before and ok_after


# Words that only ever start a statement: a batch without semicolons ("USE [master]" then
# "RESTORE DATABASE ...") is split before them too.
_SPLIT_BEFORE = {"USE", "RESTORE", "BACKUP", "PRINT", "DECLARE"}


def _starts_with_if(cur):
    for t in cur:
        if t.kind not in ("ws", "comment"):
            return t.up() == "IF"
    return False


def split_statements(toks):
    """Splits at top-level semicolons and GO lines; returns lists of tokens (trimmed, non-empty)."""
    out, cur = [], []
    depth = block = 0
    for i, t in enumerate(toks):
        if depth == 0 and block == 0 and t.kind == "word" and t.text.upper() in _SPLIT_BEFORE \
                and cur and not _starts_with_if(cur):
            st = strip_tokens(cur)
            if st:
                out.append(st)
            cur = []
        if t.kind == "lp":
            depth += 1
        elif t.kind == "rp":
            depth = max(0, depth - 1)
        elif depth == 0:
            block = max(0, block + _block_delta(toks, i))
        if depth == 0 and block == 0 and (t.kind == "semi" or _is_go(toks, i)):
            st = strip_tokens(cur)
            if st:
                out.append(st)
            cur = []
            continue
        cur.append(t)
    st = strip_tokens(cur)
    if st:
        out.append(st)
    return out


# ---------------------------------------------------------------------------------------------
# Statement classification

_STMT_START = {"SELECT", "INSERT", "UPDATE", "DELETE", "BEGIN", "COMMIT", "ROLLBACK", "SET",
               "EXEC", "EXECUTE", "PRINT", "RETURN", "IF", "WITH", "CREATE", "DROP", "ALTER",
               "TRUNCATE", "DECLARE", "USE", "RAISERROR", "THROW", "MERGE", "GRANT", "REVOKE",
               "RESTORE", "BACKUP", "WHILE", "SAVE", "WAITFOR"}

TSQL_SET_OPTIONS = {
    "ANSI_NULLS", "ANSI_NULL_DFLT_ON", "ANSI_NULL_DFLT_OFF", "ANSI_PADDING", "ANSI_WARNINGS",
    "ANSI_DEFAULTS", "ARITHABORT", "ARITHIGNORE", "CONCAT_NULL_YIELDS_NULL", "CURSOR_CLOSE_ON_COMMIT",
    "DATEFIRST", "DATEFORMAT", "DEADLOCK_PRIORITY", "FMTONLY", "FORCEPLAN", "IDENTITY_INSERT",
    "IMPLICIT_TRANSACTIONS", "LANGUAGE", "LOCK_TIMEOUT", "NOCOUNT", "NOEXEC", "NUMERIC_ROUNDABORT",
    "PARSEONLY", "QUERY_GOVERNOR_COST_LIMIT", "QUOTED_IDENTIFIER", "REMOTE_PROC_TRANSACTIONS",
    "ROWCOUNT", "SHOWPLAN_ALL", "SHOWPLAN_TEXT", "SHOWPLAN_XML", "STATISTICS", "TEXTSIZE",
    "XACT_ABORT", "CONTEXT_INFO", "NO_BROWSETABLE", "OFFSETS", "CONCAT_NULL_YIELDS_NULL"}


# ALTER DATABASE x SET <option>: SQL Server database options with no PostgreSQL meaning.
TSQL_DATABASE_OPTIONS = {
    "SINGLE_USER", "MULTI_USER", "RESTRICTED_USER", "RECOVERY", "COMPATIBILITY_LEVEL", "READ_ONLY",
    "READ_WRITE", "OFFLINE", "ONLINE", "EMERGENCY", "AUTO_CLOSE", "AUTO_SHRINK",
    "AUTO_CREATE_STATISTICS", "AUTO_UPDATE_STATISTICS", "AUTO_UPDATE_STATISTICS_ASYNC",
    "PAGE_VERIFY", "ANSI_NULLS", "ANSI_PADDING", "ANSI_WARNINGS", "ARITHABORT",
    "QUOTED_IDENTIFIER", "RECURSIVE_TRIGGERS", "ALLOW_SNAPSHOT_ISOLATION",
    "READ_COMMITTED_SNAPSHOT", "TRUSTWORTHY", "DB_CHAINING", "PARAMETERIZATION",
    "CURSOR_CLOSE_ON_COMMIT", "CURSOR_DEFAULT", "CONCAT_NULL_YIELDS_NULL",
    "NUMERIC_ROUNDABORT", "ANSI_NULL_DEFAULT", "DISABLE_BROKER", "ENABLE_BROKER",
    "NEW_BROKER", "TARGET_RECOVERY_TIME", "DATE_CORRELATION_OPTIMIZATION", "FILESTREAM",
    "CONTAINMENT", "HONOR_BROKER_PRIORITY", "DELAYED_DURABILITY", "QUERY_STORE"}


def _words(toks):
    return [toks[i].up() for i in _sig(toks)]


def _find_matching_paren(toks, i):
    depth = 0
    for j in range(i, len(toks)):
        if toks[j].kind == "lp":
            depth += 1
        elif toks[j].kind == "rp":
            depth -= 1
            if depth == 0:
                return j
    return None


def _strip_block(toks):
    """BEGIN ... END around a branch -> its content."""
    toks = strip_tokens(toks)
    s = _sig(toks)
    if len(s) >= 2 and toks[s[0]].up() == "BEGIN" and toks[s[-1]].up() == "END" and \
            _block_delta(toks, s[0]) == 1:
        return strip_tokens(toks[s[0] + 1:s[-1]])
    return toks


def _split_if(toks):
    """IF <cond> <stmt> [ELSE <stmt>] -> (cond_tokens, then_tokens, else_tokens or None)."""
    s = _sig(toks)
    i = s[0] + 1          # after IF
    n = len(toks)
    # condition: up to the first top-level statement keyword (not inside parentheses)
    depth = 0
    j = i
    cond_end = None
    while j < n:
        t = toks[j]
        if t.kind == "lp":
            depth += 1
        elif t.kind == "rp":
            depth -= 1
        elif depth == 0 and t.kind == "word" and t.text.upper() in _STMT_START and j > i:
            # "SELECT" directly after EXISTS would be inside parentheses, so this is the branch
            cond_end = j
            break
        j += 1
    if cond_end is None:
        raise SyntaxError("Incorrect syntax near the IF condition.")
    cond = strip_tokens(toks[i:cond_end])
    rest = toks[cond_end:]
    depth = block = 0
    for k, t in enumerate(rest):
        if t.kind == "lp":
            depth += 1
        elif t.kind == "rp":
            depth -= 1
        elif depth == 0:
            if block == 0 and t.up() == "ELSE":
                return cond, _strip_block(rest[:k]), _strip_block(rest[k + 1:])
            block = max(0, block + _block_delta(rest, k))
    return cond, _strip_block(rest), None


_NAME_RE = r"(\[(?:[^\]]|\]\])+\]|\"(?:[^\"]|\"\")+\"|[^\s;]+)"
_RESTORE_RE = re.compile(r"^\s*RESTORE\s+DATABASE\s+" + _NAME_RE +
                         r"\s+FROM\s+DISK\s*=\s*N?'((?:[^']|'')*)'(.*)$", re.I | re.S)
_BACKUP_RE = re.compile(r"^\s*BACKUP\s+DATABASE\s+" + _NAME_RE +
                        r"\s+TO\s+DISK\s*=\s*N?'((?:[^']|'')*)'(.*)$", re.I | re.S)


def unquote_name(name):
    name = name.strip()
    if name.startswith("[") and name.endswith("]"):
        return name[1:-1].replace("]]", "]")
    if name.startswith('"') and name.endswith('"'):
        return name[1:-1].replace('""', '"')
    return name


def _with_words(tail):
    """Bare words of a WITH clause (string literals removed), upper-case."""
    return {t.text.upper() for t in lex(tail) if t.kind == "word"}


def classify(toks):
    """Returns (kind, info) for one statement's tokens."""
    w = _words(toks)
    if not w:
        return ("empty", None)
    first = w[0]
    text = render(toks)
    if first == "IF":
        return ("if", _split_if(toks))
    if first == "RESTORE":
        m = _RESTORE_RE.match(text)
        if not m:
            raise SyntaxError("Incorrect syntax near 'RESTORE'.")
        return ("restore", {"db": unquote_name(m.group(1)), "file": m.group(2).replace("''", "'"),
                            "with": _with_words(m.group(3))})
    if first == "BACKUP":
        m = _BACKUP_RE.match(text)
        if not m:
            raise SyntaxError("Incorrect syntax near 'BACKUP'.")
        return ("backup", {"db": unquote_name(m.group(1)), "file": m.group(2).replace("''", "'"),
                           "with": _with_words(m.group(3))})
    if first == "USE" and len(w) >= 2:
        s = _sig(toks)
        return ("use", unquote_name(render(toks[s[1]:])).strip())
    if first == "SET" and len(w) >= 2 and w[1] in TSQL_SET_OPTIONS:
        s = _sig(toks)
        return ("set", (w[1], [toks[k].text for k in s[2:]]))
    if first == "BEGIN" and (len(w) == 1 or w[1] in ("TRAN", "TRANSACTION", "WORK", "DISTRIBUTED")):
        return ("begin", None)
    if first in ("COMMIT", "ROLLBACK") and len(w) <= 3:
        return (first.lower(), None)
    if first == "SAVE":
        return ("noop", None)
    if first == "ALTER" and len(w) >= 4 and w[1] == "DATABASE" and \
            (w[3] in ("MODIFY", "ADD", "REMOVE") or
             (w[3] == "SET" and len(w) >= 5 and w[4] in TSQL_DATABASE_OPTIONS)):
        return ("noop", None)
    if first == "PRINT":
        return ("print", strip_tokens(toks[_sig(toks)[1]:]))
    return ("sql", toks)


# ---------------------------------------------------------------------------------------------
# Translation of one plain statement to PostgreSQL

DATE_UNITS = {
    "YEAR", "YY", "YYYY", "QUARTER", "QQ", "Q", "MONTH", "MM", "M", "DAYOFYEAR", "DY", "Y", "DAY",
    "DD", "D", "WEEK", "WK", "WW", "WEEKDAY", "DW", "W", "HOUR", "HH", "MINUTE", "MI", "N",
    "SECOND", "SS", "S", "MILLISECOND", "MS", "MICROSECOND", "MCS", "NANOSECOND", "NS"}
_DATE_FUNCS = {"DATEADD", "DATEDIFF", "DATEPART", "DATENAME", "DATEDIFF_BIG"}

_SYSVARS = {
    "@@VERSION": "version()",
    "@@SPID": "pg_backend_pid()",
    "@@IDENTITY": "scope_identity()",
    "@@TRANCOUNT": "0",
    "@@ROWCOUNT": "0",
    "@@ERROR": "0",
    "@@SERVERNAME": "serverproperty('servername')",
    "@@LANGUAGE": "'us_english'",
    "@@MAX_PRECISION": "38",
    "@@DATEFIRST": "7",
}


def _simple_ident(s):
    return re.match(r"^[A-Za-z_][A-Za-z0-9_$]*$", s) is not None


def translate(toks, params):
    """Translates one plain statement. params: dict of lower-case names (without @) -> value, or
    None when the statement has no parameters. Returns (sql, args) ready for cursor.execute."""
    out = []
    toks = list(toks)
    n = len(toks)
    used = {}
    sig = _sig(toks)
    # SELECT [DISTINCT] TOP n ... -> ... LIMIT n (simple form only)
    limit = None
    if len(sig) >= 3 and toks[sig[0]].up() == "SELECT":
        k = 1
        if toks[sig[1]].up() in ("DISTINCT", "ALL"):
            k = 2
        if len(sig) > k + 1 and toks[sig[k]].up() == "TOP":
            nt = toks[sig[k + 1]]
            if nt.kind == "num":
                limit = nt.text
                toks[sig[k]] = Token("ws", "")
                toks[sig[k + 1]] = Token("ws", "")
            elif nt.kind == "lp":
                close = _find_matching_paren(toks, sig[k + 1])
                if close is not None:
                    limit = render(toks[sig[k + 1]:close + 1])
                    for q in range(sig[k], close + 1):
                        toks[q] = Token("ws", "")
    i = 0
    while i < n:
        t = toks[i]
        if t.kind == "bid":
            name = t.text[1:-1].replace("]]", "]")
            out.append(name if _simple_ident(name) else '"' + name.lower().replace('"', '""') + '"')
        elif t.kind == "qid":
            name = t.text[1:-1].replace('""', '"')
            out.append(name if _simple_ident(name) else '"' + name.lower().replace('"', '""') + '"')
        elif t.kind == "word" and t.text.upper() in _DATE_FUNCS:
            # dateadd(mi, ...) -> dateadd('mi', ...): the unit becomes a string for compat.sql's
            # functions, which do the timestamp arithmetic.
            j = _next_sig(toks, i)
            if j is not None and toks[j].kind == "lp":
                k = _next_sig(toks, j)
                if k is not None and toks[k].kind in ("word", "bid", "qid", "str") and \
                        toks[k].text.strip("[]\"'").upper() in DATE_UNITS:
                    nk = _next_sig(toks, k)
                    if nk is not None and toks[nk].kind == "comma":
                        out.append(t.text.lower())
                        out.append(render(toks[i + 1:k]))
                        out.append("'" + toks[k].text.strip("[]\"'").lower() + "'")
                        i = k + 1
                        continue
            out.append(t.text)
        elif t.kind == "sysvar":
            out.append(_SYSVARS.get(t.text.upper(), "NULL"))
        elif t.kind == "var":
            key = t.text[1:].lower()
            if params is not None and key in params:
                out.append("%(" + key + ")s")
                used[key] = params[key]
            else:
                raise NameError('Must declare the scalar variable "%s".' % t.text)
        elif t.kind == "op" and t.text == "%" and params is not None:
            out.append("%%")
        elif t.kind == "str" and params is not None and "%" in t.text:
            out.append(t.text.replace("%", "%%"))
        elif t.kind == "qmark":
            raise SyntaxError("Incorrect syntax near '?'.")
        else:
            out.append(t.text)
        i += 1
    sql = "".join(out)
    if limit is not None:
        sql = sql.rstrip() + " LIMIT " + limit
    if params is None:
        return sql, None
    return sql, used


def statement_kind(toks):
    """TDS 'current command' code for a DONE token: SELECT, INSERT, UPDATE, DELETE or other."""
    w = _words(toks)
    first = w[0] if w else ""
    return first
