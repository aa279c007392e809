#!/usr/bin/python3
# Stand-in for SQL Server (the OEE database server), see README.md beside this file.
# A small TDS 7.x server on 127.0.0.1:1433 that Mono's System.Data.SqlClient and FreeTDS's ODBC
# driver talk to. Logins are checked against PostgreSQL roles, and every statement is handed to
# PostgreSQL (after tsql.py's rewrites), which does the real work. RESTORE DATABASE / BACKUP
# DATABASE read and write the stand-in's backup format: a plain pg_dump SQL script of schemas dbo
# and trk2.
#
# Python 3 standard library + psycopg2 (Debian package python3-psycopg2).

import argparse
import datetime
import decimal
import logging
import os
import queue
import re
import signal
import socket
import socketserver
import struct
import subprocess
import sys
import tempfile
import threading
import uuid

import psycopg2
import psycopg2.extensions

sys.path.insert(0, os.path.dirname(os.path.abspath(__file__)))
import tsql  # noqa: E402

HERE = os.path.dirname(os.path.abspath(__file__))
COMPAT_SQL = os.path.join(HERE, "compat.sql")
PG_HOST = os.environ.get("TDS_PG_HOST", "127.0.0.1")
PG_PORT = int(os.environ.get("TDS_PG_PORT", "5432"))
# Used only until compat.sql's SERVERPROPERTY('productversion') has been read at a login (the
# emulated version is set in compat.sql, nowhere else).
FALLBACK_VERSION = "11.0.2100.60"
SERVER_NAME = socket.gethostname() or "localhost"

log = logging.getLogger("tds")

# Packet types
PT_SQLBATCH, PT_RPC, PT_REPLY, PT_ATTENTION, PT_TM, PT_LOGIN7, PT_PRELOGIN = 1, 3, 4, 6, 14, 16, 18
# Tokens
TK_COLMETADATA, TK_ROW, TK_ERROR, TK_INFO, TK_LOGINACK, TK_ENVCHANGE = 0x81, 0xD1, 0xAA, 0xAB, 0xAD, 0xE3
TK_DONE, TK_DONEPROC, TK_DONEINPROC, TK_RETURNSTATUS, TK_RETURNVALUE = 0xFD, 0xFE, 0xFF, 0x79, 0xAC
DONE_MORE, DONE_ERROR, DONE_INXACT, DONE_COUNT, DONE_ATTN = 0x01, 0x02, 0x04, 0x10, 0x20
CMD_SELECT, CMD_INSERT, CMD_DELETE, CMD_UPDATE = 0xC1, 0xC3, 0xC4, 0xC5
# SQL_Latin1_General_CP1_CI_AS
COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])
# TDS data types
T_NULL, T_INT1, T_BIT, T_INT2, T_INT4, T_DATETIM4, T_FLT4, T_MONEY, T_DATETIME, T_FLT8 = \
    0x1F, 0x30, 0x32, 0x34, 0x38, 0x3A, 0x3B, 0x3C, 0x3D, 0x3E
T_MONEY4, T_INT8 = 0x7A, 0x7F
T_GUID, T_INTN, T_DECIMAL, T_NUMERIC, T_BITN, T_DECIMALN, T_NUMERICN, T_FLTN, T_MONEYN, \
    T_DATETIMN = 0x24, 0x26, 0x37, 0x3F, 0x68, 0x6A, 0x6C, 0x6D, 0x6E, 0x6F
T_CHAR, T_VARCHAR, T_BINARY, T_VARBINARY = 0x2F, 0x27, 0x2D, 0x25
T_DATEN, T_TIMEN, T_DATETIME2N, T_DATETIMEOFFSETN = 0x28, 0x29, 0x2A, 0x2B
T_BIGVARBIN, T_BIGVARCHR, T_BIGBINARY, T_BIGCHAR, T_NVARCHAR, T_NCHAR = \
    0xA5, 0xA7, 0xAD, 0xAF, 0xE7, 0xEF
T_IMAGE, T_TEXT, T_NTEXT, T_SSVARIANT, T_XML, T_UDT = 0x22, 0x23, 0x63, 0x62, 0xF1, 0xF0

FIXED_LEN = {T_NULL: 0, T_INT1: 1, T_BIT: 1, T_INT2: 2, T_INT4: 4, T_DATETIM4: 4, T_FLT4: 4,
             T_MONEY: 8, T_DATETIME: 8, T_FLT8: 8, T_MONEY4: 4, T_INT8: 8}
BYTELEN = {T_GUID, T_INTN, T_DECIMAL, T_NUMERIC, T_BITN, T_DECIMALN, T_NUMERICN, T_FLTN, T_MONEYN,
           T_DATETIMN, T_CHAR, T_VARCHAR, T_BINARY, T_VARBINARY}
USHORTLEN = {T_BIGVARBIN, T_BIGVARCHR, T_BIGBINARY, T_BIGCHAR, T_NVARCHAR, T_NCHAR}
CHAR_TYPES = {T_BIGVARCHR, T_BIGCHAR, T_NVARCHAR, T_NCHAR, T_TEXT, T_NTEXT}

EPOCH_1900 = datetime.datetime(1900, 1, 1)
DATE_0001 = datetime.date(1, 1, 1)

# PostgreSQL type OIDs
OID_BOOL, OID_BYTEA, OID_INT8, OID_INT2, OID_INT4, OID_OID = 16, 17, 20, 21, 23, 26
OID_FLOAT4, OID_FLOAT8, OID_MONEY, OID_NUMERIC = 700, 701, 790, 1700
OID_DATE, OID_TIMESTAMP, OID_TIMESTAMPTZ = 1082, 1114, 1184
OID_BPCHAR, OID_VARCHAR = 1042, 1043

# SQLSTATE -> SQL Server error number (for clients that look at numbers)
PG_ERRNUM = {"42P01": 208, "42703": 207, "42883": 195, "23505": 2627, "23503": 547, "23502": 515,
             "23514": 547, "42601": 102, "22P02": 245, "42501": 229, "3D000": 911, "42P04": 1801,
             "22003": 220, "22012": 8134, "57014": 3617, "42P07": 2714, "42710": 2714,
             "25P02": 3930}


class TdsError(Exception):
    def __init__(self, msg, number=50000, cls=16, state=1):
        Exception.__init__(self, msg)
        self.msg, self.number, self.cls, self.state = msg, number, cls, state


class Cancelled(Exception):
    pass


# ---------------------------------------------------------------------------------------------
# Encoding helpers

def ucs2(s):
    return s.encode("utf-16-le", "surrogatepass")


def b_varchar(s):
    e = ucs2(s)
    return bytes([len(e) // 2]) + e


def us_varchar(s):
    e = ucs2(s)
    return struct.pack("<H", len(e) // 2) + e


def env_token(kind, new, old):
    body = bytes([kind]) + b_varchar(new) + b_varchar(old)
    return struct.pack("<BH", TK_ENVCHANGE, len(body)) + body


def env_bytes_token(kind, new, old):
    body = bytes([kind, len(new)]) + new + bytes([len(old)]) + old
    return struct.pack("<BH", TK_ENVCHANGE, len(body)) + body


def msg_token(tok, number, state, cls, text, tds72, proc="", line=1):
    body = struct.pack("<iBB", number, state, cls) + us_varchar(text[:4000]) + \
        b_varchar(SERVER_NAME[:128]) + b_varchar(proc) + \
        (struct.pack("<i", line) if tds72 else struct.pack("<H", line))
    return struct.pack("<BH", tok, len(body)) + body


def encode_datetime(v):
    if isinstance(v, datetime.datetime):
        if v.tzinfo is not None:
            v = v.astimezone().replace(tzinfo=None)
        d = v.date()
        secs = v.hour * 3600 + v.minute * 60 + v.second
        ticks = int(round(secs * 300 + v.microsecond * 300 / 1e6))
    else:
        d, ticks = v, 0
    days = (d - EPOCH_1900.date()).days
    if ticks >= 300 * 86400:
        days += 1
        ticks -= 300 * 86400
    return struct.pack("<iI", days, ticks)


class Column(object):
    """One result column: TDS type info + value encoder."""

    def __init__(self, name, kind, size=0, prec=0, scale=0):
        self.name, self.kind, self.size, self.prec, self.scale = name, kind, size, prec, scale

    def typeinfo(self):
        k = self.kind
        if k in (T_INTN, T_BITN, T_FLTN, T_DATETIMN):
            return bytes([k, self.size])
        if k == T_NUMERICN:
            return bytes([k, self.size, self.prec, self.scale])
        if k == T_NVARCHAR:
            return bytes([k]) + struct.pack("<H", self.size) + COLLATION
        if k == T_BIGVARBIN:
            return bytes([k]) + struct.pack("<H", self.size)
        raise ValueError(k)

    def encode(self, v):
        k = self.kind
        if k == T_NVARCHAR:
            if v is None:
                return b"\xff\xff\xff\xff\xff\xff\xff\xff" if self.size == 0xFFFF else b"\xff\xff"
            if not isinstance(v, str):
                v = value_to_text(v)
            e = ucs2(v)
            if self.size == 0xFFFF:
                return plp(e)
            return struct.pack("<H", len(e)) + e
        if k == T_BIGVARBIN:
            if v is None:
                return b"\xff\xff\xff\xff\xff\xff\xff\xff" if self.size == 0xFFFF else b"\xff\xff"
            e = bytes(v)
            if self.size == 0xFFFF:
                return plp(e)
            return struct.pack("<H", len(e)) + e
        if v is None:
            return b"\x00"
        if k == T_INTN:
            fmt = {1: "<B", 2: "<h", 4: "<i", 8: "<q"}[self.size]
            return bytes([self.size]) + struct.pack(fmt, int(v))
        if k == T_BITN:
            return b"\x01" + (b"\x01" if v else b"\x00")
        if k == T_FLTN:
            return bytes([self.size]) + struct.pack("<f" if self.size == 4 else "<d", float(v))
        if k == T_DATETIMN:
            return b"\x08" + encode_datetime(v)
        if k == T_NUMERICN:
            dv = decimal.Decimal(v)
            scaled = int(dv.scaleb(self.scale).to_integral_value(rounding=decimal.ROUND_HALF_UP))
            sign = 1 if scaled >= 0 else 0
            mag = abs(scaled).to_bytes(self.size - 1, "little")
            return bytes([self.size, sign]) + mag
        raise ValueError(k)


def plp(e):
    out = struct.pack("<Q", len(e))
    if e:
        out += struct.pack("<I", len(e)) + e
    return out + b"\x00\x00\x00\x00"


def value_to_text(v):
    if isinstance(v, (bytes, bytearray, memoryview)):
        return "0x" + bytes(v).hex().upper()
    if isinstance(v, bool):
        return "1" if v else "0"
    return str(v)


def numeric_size(prec):
    return 5 if prec <= 9 else 9 if prec <= 19 else 13 if prec <= 28 else 17


# ---------------------------------------------------------------------------------------------
# Reading helpers for RPC parameters

class Reader(object):
    def __init__(self, data, pos=0):
        self.d, self.p = data, pos

    def take(self, n):
        if self.p + n > len(self.d):
            raise TdsError("Malformed TDS request (truncated).", 4002)
        b = self.d[self.p:self.p + n]
        self.p += n
        return b

    def u8(self):
        return self.take(1)[0]

    def u16(self):
        return struct.unpack("<H", self.take(2))[0]

    def u32(self):
        return struct.unpack("<I", self.take(4))[0]

    def u64(self):
        return struct.unpack("<Q", self.take(8))[0]

    def more(self):
        return self.p < len(self.d)

    def peek(self):
        return self.d[self.p]


def decode_char(raw, kind, collation):
    if kind in (T_NVARCHAR, T_NCHAR, T_NTEXT):
        return raw.decode("utf-16-le", "replace")
    codepage = "cp1252"
    if collation and len(collation) == 5 and (collation[3] & 0x04):   # fUTF8
        codepage = "utf-8"
    return raw.decode(codepage, "replace")


def read_type_info(r):
    kind = r.u8()
    info = {"kind": kind}
    if kind in FIXED_LEN:
        info["len"] = FIXED_LEN[kind]
    elif kind in BYTELEN:
        info["maxlen"] = r.u8()
        if kind in (T_DECIMAL, T_NUMERIC, T_DECIMALN, T_NUMERICN):
            info["prec"] = r.u8()
            info["scale"] = r.u8()
    elif kind == T_DATEN:
        pass
    elif kind in (T_TIMEN, T_DATETIME2N, T_DATETIMEOFFSETN):
        info["scale"] = r.u8()
    elif kind in USHORTLEN:
        info["maxlen"] = r.u16()
        if kind in CHAR_TYPES:
            info["collation"] = r.take(5)
    elif kind in (T_TEXT, T_NTEXT, T_IMAGE):
        info["maxlen"] = r.u32()
        if kind != T_IMAGE:
            info["collation"] = r.take(5)
    elif kind == T_SSVARIANT:
        info["maxlen"] = r.u32()
    elif kind == T_XML:
        if r.u8():
            r.take(r.u8() * 2)
            r.take(r.u8() * 2)
            r.take(r.u16() * 2)
    else:
        raise TdsError("Unsupported parameter data type 0x%02X." % kind, 8016)
    return info


def read_plp(r):
    total = r.u64()
    if total == 0xFFFFFFFFFFFFFFFF:
        return None
    parts = []
    while True:
        n = r.u32()
        if n == 0:
            break
        parts.append(r.take(n))
    return b"".join(parts)


def decode_time(raw, scale):
    ticks = int.from_bytes(raw, "little")
    us = ticks * 10 ** 6 // 10 ** scale
    return (datetime.datetime.min + datetime.timedelta(microseconds=us)).time()


def decode_decimal(raw, scale):
    sign = raw[0]
    mag = int.from_bytes(raw[1:], "little")
    v = decimal.Decimal(mag).scaleb(-scale)
    return v if sign == 1 else -v


def read_value(r, info):
    kind = info["kind"]
    if kind in FIXED_LEN:
        raw = r.take(info["len"])
        return decode_fixed(kind, raw)
    if kind in BYTELEN:
        n = r.u8()
        if n == 0:
            return None if kind not in (T_CHAR, T_VARCHAR, T_BINARY, T_VARBINARY) else (
                "" if kind in (T_CHAR, T_VARCHAR) else b"")
        raw = r.take(n)
        if kind == T_INTN:
            return {1: lambda b: b[0], 2: lambda b: struct.unpack("<h", b)[0],
                    4: lambda b: struct.unpack("<i", b)[0],
                    8: lambda b: struct.unpack("<q", b)[0]}[n](raw)
        if kind == T_BITN:
            return 1 if raw[0] else 0
        if kind == T_FLTN:
            return struct.unpack("<f" if n == 4 else "<d", raw)[0]
        if kind == T_DATETIMN:
            return decode_fixed(T_DATETIME if n == 8 else T_DATETIM4, raw)
        if kind == T_MONEYN:
            return decode_fixed(T_MONEY if n == 8 else T_MONEY4, raw)
        if kind in (T_DECIMAL, T_NUMERIC, T_DECIMALN, T_NUMERICN):
            return decode_decimal(raw, info["scale"])
        if kind == T_GUID:
            return str(uuid.UUID(bytes_le=bytes(raw)))
        if kind in (T_CHAR, T_VARCHAR):
            return raw.decode("cp1252", "replace")
        return bytes(raw)
    if kind == T_DATEN:
        n = r.u8()
        if n == 0:
            return None
        return DATE_0001 + datetime.timedelta(days=int.from_bytes(r.take(n), "little"))
    if kind in (T_TIMEN, T_DATETIME2N, T_DATETIMEOFFSETN):
        n = r.u8()
        if n == 0:
            return None
        raw = r.take(n)
        scale = info["scale"]
        tlen = 3 if scale <= 2 else 4 if scale <= 4 else 5
        if kind == T_TIMEN:
            return decode_time(raw, scale)
        t = decode_time(raw[:tlen], scale)
        d = DATE_0001 + datetime.timedelta(days=int.from_bytes(raw[tlen:tlen + 3], "little"))
        v = datetime.datetime.combine(d, t)
        if kind == T_DATETIMEOFFSETN:
            off = struct.unpack("<h", raw[tlen + 3:tlen + 5])[0]
            tz = datetime.timezone(datetime.timedelta(minutes=off))
            v = v.replace(tzinfo=datetime.timezone.utc).astimezone(tz)
        return v
    if kind in USHORTLEN:
        if info["maxlen"] == 0xFFFF:
            raw = read_plp(r)
        else:
            n = r.u16()
            raw = None if n == 0xFFFF else r.take(n)
        if raw is None:
            return None
        if kind in CHAR_TYPES:
            return decode_char(raw, kind, info.get("collation"))
        return bytes(raw)
    if kind in (T_TEXT, T_NTEXT, T_IMAGE):
        n = r.u32()
        if n == 0xFFFFFFFF:
            return None
        raw = r.take(n)
        if kind == T_IMAGE:
            return bytes(raw)
        return decode_char(raw, kind, info.get("collation"))
    if kind in (T_SSVARIANT, T_XML):
        raw = read_plp(r) if kind == T_XML else None
        if kind == T_SSVARIANT:
            n = r.u32()
            r.take(n)
            raise TdsError("sql_variant parameters are not supported by this server.", 8016)
        return None if raw is None else raw.decode("utf-16-le", "replace")
    raise TdsError("Unsupported parameter data type 0x%02X." % kind, 8016)


def decode_fixed(kind, raw):
    if kind == T_NULL:
        return None
    if kind == T_INT1:
        return raw[0]
    if kind == T_BIT:
        return 1 if raw[0] else 0
    if kind == T_INT2:
        return struct.unpack("<h", raw)[0]
    if kind == T_INT4:
        return struct.unpack("<i", raw)[0]
    if kind == T_INT8:
        return struct.unpack("<q", raw)[0]
    if kind == T_FLT4:
        return struct.unpack("<f", raw)[0]
    if kind == T_FLT8:
        return struct.unpack("<d", raw)[0]
    if kind == T_DATETIME:
        days, ticks = struct.unpack("<iI", raw)
        return EPOCH_1900 + datetime.timedelta(days=days, microseconds=round(ticks * 10 ** 6 / 300))
    if kind == T_DATETIM4:
        days, mins = struct.unpack("<HH", raw)
        return EPOCH_1900 + datetime.timedelta(days=days, minutes=mins)
    if kind == T_MONEY:
        hi, lo = struct.unpack("<iI", raw)
        return decimal.Decimal((hi << 32) | lo).scaleb(-4)
    if kind == T_MONEY4:
        return decimal.Decimal(struct.unpack("<i", raw)[0]).scaleb(-4)
    raise TdsError("Unsupported data type 0x%02X." % kind, 8016)


# ---------------------------------------------------------------------------------------------
# Paths coming from Windows-minded clients

def host_path(p):
    """Backslashes become slashes; each missing component is looked up without case (the client
    runs with MONO_IOMAP=all and may spell folders in another case)."""
    p = p.replace("\\", "/")
    if os.path.exists(p) or not p.startswith("/"):
        return p
    parts = [x for x in p.split("/") if x]
    cur = "/"
    for i, part in enumerate(parts):
        cand = os.path.join(cur, part)
        if not os.path.exists(cand) and os.path.isdir(cur):
            low = part.lower()
            for name in os.listdir(cur):
                if name.lower() == low:
                    cand = os.path.join(cur, name)
                    break
            else:
                return os.path.join(cur, *parts[i:])
        cur = cand
    return cur


def pg_ident(name):
    return '"' + name.replace('"', '""') + '"'


def run_compat(conn, dbname):
    """Runs compat.sql in the database of conn and sets its search_path (dbo, public)."""
    with open(COMPAT_SQL, "r", encoding="utf-8") as f:
        script = f.read()
    cur = conn.cursor()
    cur.execute(script)
    cur.execute("ALTER DATABASE %s SET search_path = dbo, public" % pg_ident(dbname))
    cur.close()


# ---------------------------------------------------------------------------------------------
# One client connection

class Session(object):
    spid_lock = threading.Lock()
    next_spid = 51
    last_version = FALLBACK_VERSION    # PRELOGIN comes before any login: the last one read

    def __init__(self, sock, addr):
        self.sock = sock
        self.addr = addr
        with Session.spid_lock:
            self.spid = Session.next_spid
            Session.next_spid += 1
            if Session.next_spid > 32000:
                Session.next_spid = 51
        self.q = queue.Queue()
        self.send_lock = threading.Lock()
        self.packet_size = 4096
        self.pktid = 1
        self.tds_version = 0x74000004
        self.tds72 = True
        self.pg = None
        self.user = self.password = None
        self.login_db = self.db = "master"
        self.db_display = "master"
        self.busy = False
        self.attn = threading.Event()
        self.prepared = {}
        self.next_handle = 1
        self.nocount = False
        self.fmtonly = False
        self.domain_cache = {}
        self.in_tran = False

    # ---- transport ------------------------------------------------------------------------

    def recv_exact(self, n):
        buf = bytearray()
        while len(buf) < n:
            chunk = self.sock.recv(n - len(buf))
            if not chunk:
                return None
            buf += chunk
        return bytes(buf)

    def reader(self):
        parts, mtype, mstatus = [], None, 0
        try:
            while True:
                hdr = self.recv_exact(8)
                if hdr is None:
                    break
                typ, status, length, _spid, _pid, _win = struct.unpack(">BBHHBB", hdr)
                payload = self.recv_exact(length - 8) if length > 8 else b""
                if payload is None:
                    break
                if typ == PT_ATTENTION:
                    log.info("spid %d: ATTENTION (busy=%s)", self.spid, self.busy)
                    self.attn.set()
                    if self.busy and self.pg is not None:
                        try:
                            self.pg.cancel()
                        except Exception:
                            pass
                    self.q.put((PT_ATTENTION, status, b""))
                    continue
                if not parts:
                    mtype, mstatus = typ, status
                parts.append(payload)
                if status & 0x01:
                    self.q.put((mtype, mstatus, b"".join(parts)))
                    parts = []
        except OSError:
            pass
        if self.busy and self.pg is not None:      # client went away mid-statement
            self.attn.set()
            try:
                self.pg.cancel()
            except Exception:
                pass
        self.q.put(None)

    def send(self, data, typ=PT_REPLY):
        maxpay = max(512, self.packet_size) - 8
        out = bytearray()
        chunks = [data[i:i + maxpay] for i in range(0, len(data), maxpay)] or [b""]
        for i, ch in enumerate(chunks):
            last = i == len(chunks) - 1
            out += struct.pack(">BBHHBB", typ, 1 if last else 0, len(ch) + 8, self.spid,
                               self.pktid, 0)
            self.pktid = (self.pktid + 1) % 256
            out += ch
        with self.send_lock:
            self.sock.sendall(bytes(out))

    def run(self):
        t = threading.Thread(target=self.reader, daemon=True)
        t.start()
        try:
            while True:
                m = self.q.get()
                if m is None:
                    break
                typ, status, data = m
                if typ == PT_ATTENTION:
                    self.attn.clear()
                    self.send(self.done(TK_DONE, DONE_ATTN, 0, 0))
                    continue
                try:
                    if typ == PT_PRELOGIN:
                        self.on_prelogin(data)
                    elif typ == PT_LOGIN7:
                        if not self.on_login(data):
                            break
                    elif self.pg is None:
                        log.warning("spid %d: request type %d before login", self.spid, typ)
                        break
                    else:
                        reset = bytearray()
                        if status & 0x18:
                            reset = self.reset_connection()
                        if typ == PT_SQLBATCH:
                            self.on_batch(data, reset)
                        elif typ == PT_RPC:
                            self.on_rpc(data, reset)
                        elif typ == PT_TM:
                            self.on_tm(data, reset)
                        else:
                            self.send(bytes(reset) + self.err_token(
                                TdsError("Unsupported TDS request type %d." % typ, 4002)) +
                                self.done(TK_DONE, DONE_ERROR, 0, 0))
                except OSError:
                    break
                except Exception as e:   # keep the server alive whatever happens
                    log.exception("spid %d: internal error", self.spid)
                    try:
                        self.send(self.err_token(TdsError("Internal error: %s" % e, 50000)) +
                                  self.done(TK_DONE, DONE_ERROR, 0, 0))
                    except OSError:
                        break
        finally:
            try:
                if self.pg is not None:
                    self.pg.close()
            except Exception:
                pass
            try:
                self.sock.close()
            except OSError:
                pass
            log.info("spid %d: disconnected", self.spid)

    # ---- token builders ---------------------------------------------------------------

    def done(self, tok, status, curcmd, count):
        if self.tds72:
            return struct.pack("<BHHQ", tok, status, curcmd, count)
        return struct.pack("<BHHI", tok, status, curcmd, count & 0xFFFFFFFF)

    def err_token(self, e, tok=TK_ERROR):
        return msg_token(tok, e.number, e.state, e.cls, e.msg, self.tds72)

    def info_token(self, number, text):
        return msg_token(TK_INFO, number, 1, 0, text, self.tds72)

    # ---- PRELOGIN / LOGIN7 ----------------------------------------------------------------

    def on_prelogin(self, data):
        opts = {}
        i = 0
        while i < len(data) and data[i] != 0xFF:
            tok, off, ln = struct.unpack(">BHH", data[i:i + 5])
            opts[tok] = data[off:off + ln]
            i += 5
        enc = opts.get(1, b"\x00")[:1]
        log.info("spid %d: PRELOGIN from %s, client encryption=%s", self.spid, self.addr,
                 enc.hex())
        major, minor, build = version_parts(Session.last_version)
        items = [(0, struct.pack(">BBHH", major, minor, build, 0)),
                 (1, b"\x02"),           # ENCRYPT_NOT_SUP
                 (2, b"\x00"),
                 (3, b""),
                 (4, b"\x00")]
        head_len = 5 * len(items) + 1
        head, body = bytearray(), bytearray()
        for tok, val in items:
            head += struct.pack(">BHH", tok, head_len + len(body), len(val))
            body += val
        self.send(bytes(head) + b"\xff" + bytes(body))

    def on_login(self, p):
        (length, tdsver, pktsize, _progver, _pid, _connid) = struct.unpack_from("<IIIIII", p, 0)
        of2 = p[25]

        def field(off):
            ib, cch = struct.unpack_from("<HH", p, off)
            return p[ib:ib + 2 * cch]

        host = field(36).decode("utf-16-le", "replace")
        user = field(40).decode("utf-16-le", "replace")
        pw_raw = bytes(((b ^ 0xA5) << 4 & 0xF0) | ((b ^ 0xA5) >> 4) for b in field(44))
        password = pw_raw.decode("utf-16-le", "replace")
        app = field(48).decode("utf-16-le", "replace")
        database = field(68).decode("utf-16-le", "replace") or "master"
        self.tds_version = tdsver if tdsver >= 0x70000000 else 0x71000001
        # 7.2 and later: 8-byte row counts, 4-byte line numbers, ALL_HEADERS in requests
        self.tds72 = self.tds_version >= 0x72000000
        if 512 <= pktsize <= 32767:
            self.packet_size = pktsize
        log.info("spid %d: LOGIN7 tds=0x%08x user=%r db=%r app=%r host=%r pkt=%d",
                 self.spid, tdsver, user, database, app, host, pktsize)
        out = bytearray()
        if (of2 & 0x80) and not user:
            out += msg_token(TK_ERROR, 18452, 1, 14,
                             "Login failed. The login is from an untrusted domain and cannot be "
                             "used with Windows authentication.", self.tds72)
            out += self.done(TK_DONE, DONE_ERROR, 0, 0)
            self.send(bytes(out))
            return False
        pgdb = database.lower()
        conn, err = None, None
        for u in dict.fromkeys([user, user.lower()]):
            try:
                conn = pg_connect(u, password, pgdb)
                user = u
                break
            except psycopg2.OperationalError as e:
                err = str(e)
        if conn is None:
            log.info("spid %d: login failed: %s", self.spid, (err or "").strip())
            if err and re.search(r'database "[^"]*" does not exist', err):
                out += msg_token(TK_ERROR, 4060, 1, 11,
                                 'Cannot open database "%s" requested by the login. The login '
                                 'failed.' % database, self.tds72)
            out += msg_token(TK_ERROR, 18456, 1, 14, "Login failed for user '%s'." % user,
                             self.tds72)
            out += self.done(TK_DONE, DONE_ERROR, 0, 0)
            self.send(bytes(out))
            return False
        self.pg = conn
        self.user, self.password = user, password
        self.login_db = self.db = pgdb
        self.db_display = database
        version = self.product_version()
        Session.last_version = version
        major, minor, build = version_parts(version)
        out += env_token(1, database, "master")
        out += self.info_token(5701, "Changed database context to '%s'." % database)
        out += env_bytes_token(7, COLLATION, b"")
        out += env_token(2, "us_english", "")
        out += self.info_token(5703, "Changed language setting to us_english.")
        body = bytes([1]) + struct.pack(">I", self.tds_version) + b_varchar("Microsoft SQL Server") \
            + struct.pack(">BBH", major, minor, build)
        out += struct.pack("<BH", TK_LOGINACK, len(body)) + body
        out += env_token(4, str(self.packet_size), "4096")
        out += self.done(TK_DONE, 0, 0, 0)
        self.send(bytes(out))
        log.info("spid %d: logged in as %s to %s (server version %s)", self.spid, user, pgdb,
                 version)
        return True

    def product_version(self):
        try:
            cur = self.pg.cursor()
            cur.execute("SELECT public.serverproperty('productversion')")
            v = cur.fetchone()[0]
            cur.close()
            if v:
                return v
        except Exception:
            pass
        return FALLBACK_VERSION

    def reset_connection(self):
        out = bytearray()
        self.nocount = self.fmtonly = False
        if self.in_tran:
            try:
                self.pg.cursor().execute("ROLLBACK")
            except Exception:
                pass
            self.in_tran = False
        if self.db != self.login_db:
            try:
                conn = pg_connect(self.user, self.password, self.login_db)
                self.pg.close()
                self.pg = conn
                self.db = self.login_db
                out += env_token(1, self.login_db, self.db_display)
            except psycopg2.Error:
                pass
        out += env_bytes_token(18, b"", b"")
        return out

    # ---- requests -------------------------------------------------------------------------

    def skip_all_headers(self, data):
        if self.tds72 and len(data) >= 4:
            total = struct.unpack_from("<I", data, 0)[0]
            if 4 <= total <= len(data):
                return total
        return 0

    def on_batch(self, data, reset):
        text = data[self.skip_all_headers(data):].decode("utf-16-le", "replace")
        log.info("spid %d: BATCH %s", self.spid, shorten(text))
        resp = Response(self, TK_DONE)
        resp.parts.append(bytes(reset))
        self.run_batch(text, None, resp)
        self.send(resp.finish(final_tok=None))

    def run_batch(self, text, params, resp):
        try:
            stmts = tsql.split_statements(tsql.lex(text))
        except Exception as e:
            resp.error(TdsError(str(e), 102))
            return False
        for st in stmts:
            if not self.run_statement(st, params, resp):
                return False
        return True

    def run_statement(self, toks, params, resp):
        self.busy = True
        try:
            self.exec_statement(toks, params, resp)
            return True
        except TdsError as e:
            resp.error(e)
        except Cancelled:
            resp.cancelled = True
        except psycopg2.extensions.QueryCanceledError as e:
            if self.attn.is_set():
                resp.cancelled = True
            else:
                resp.error(pg_error(e))
        except psycopg2.Error as e:
            resp.error(pg_error(e))
        except (SyntaxError, NameError) as e:
            resp.error(TdsError(str(e), 137 if isinstance(e, NameError) else 102, 15))
        finally:
            self.busy = False
        return False

    def exec_statement(self, toks, params, resp):
        if self.attn.is_set():
            raise Cancelled()
        kind, info = tsql.classify(toks)
        if kind == "empty" or kind == "noop":
            return
        if kind == "if":
            cond, then_t, else_t = info
            csql, cargs = tsql.translate(cond, params)
            cur = self.pg.cursor()
            cur.execute("SELECT CASE WHEN (" + csql + ") THEN 1 ELSE 0 END", cargs)
            ok = cur.fetchone()[0] == 1
            cur.close()
            branch = then_t if ok else else_t
            if branch:
                for st in tsql.split_statements(branch):
                    self.exec_statement(st, params, resp)
            return
        if kind == "set":
            opt, rest = info
            on = bool(rest) and rest[0].upper() == "ON"
            if opt == "NOCOUNT":
                self.nocount = on
            elif opt == "FMTONLY":
                self.fmtonly = on
            elif opt == "LANGUAGE":
                resp.parts.append(env_token(2, "us_english", "us_english"))
            resp.done(0, 0, None)
            return
        if kind == "use":
            self.use_database(info, resp)
            return
        if kind in ("begin", "commit", "rollback"):
            self.transaction(kind, resp)
            return
        if kind == "print":
            resp.parts.append(self.info_token(0, tsql.render(info).strip("'")))
            return
        if kind == "restore":
            self.restore(info, resp)
            return
        if kind == "backup":
            self.backup(info, resp)
            return
        # plain statement
        sql, args = tsql.translate(toks, params)
        first = (tsql.statement_kind(toks) or "").upper()
        if self.fmtonly and first not in ("SELECT", "WITH"):
            resp.done(0, 0, None)
            return
        cur = self.pg.cursor()
        cur.execute(sql, args)
        if cur.description is not None:
            rows = [] if self.fmtonly else cur.fetchall()
            cols = self.describe(cur.description, rows, toks)
            cur.close()
            resp.result(cols, rows)
            resp.done(CMD_SELECT, len(rows), None if self.nocount else len(rows))
            return
        status = (cur.statusmessage or "").split()
        cur.close()
        verb = status[0].upper() if status else ""
        cmd = {"INSERT": CMD_INSERT, "UPDATE": CMD_UPDATE, "DELETE": CMD_DELETE,
               "SELECT": CMD_SELECT}.get(verb, 0)
        count = None
        if cmd and status and status[-1].isdigit() and not self.nocount:
            count = int(status[-1])
        if verb == "BEGIN":
            self.in_tran = True
        elif verb in ("COMMIT", "ROLLBACK"):
            self.in_tran = False
        resp.done(cmd, count or 0, count)

    # ---- result description ---------------------------------------------------------------

    def describe(self, desc, rows, toks):
        names = {}
        for t in toks:
            if t.kind in ("word", "bid", "qid"):
                w = t.text.strip('[]"')
                names.setdefault(w.lower(), w)
        domains = self.lookup_domains(desc)
        loose = [i for i, d in enumerate(desc) if d.type_code == OID_INT2 and not d.table_oid]
        if loose:
            # A smallint column without a table of origin (UNION, CASE, ...) lost its domain:
            # take it from a same-named bit/tinyint column of a table the statement reads.
            byname = self.lookup_named_domains(toks, [desc[i].name for i in loose])
            for i in loose:
                domains[i] = byname.get(desc[i].name.lower())
        cols = []
        for i, d in enumerate(desc):
            name = d.name
            if name == "?column?":
                name = ""
            name = names.get(name.lower(), name)
            oid = d.type_code
            dom = domains.get(i)
            values = [r[i] for r in rows]
            if dom == "tsql_bit" or oid == OID_BOOL:
                col = Column(name, T_BITN, 1)
            elif dom == "tsql_tinyint":
                col = Column(name, T_INTN, 1)
            elif oid == OID_INT2:
                col = Column(name, T_INTN, 2)
            elif oid in (OID_INT4, OID_OID):
                col = Column(name, T_INTN, 4)
            elif oid == OID_INT8:
                # count(*), sum(int), ... are int in SQL Server but bigint in PostgreSQL: a
                # computed bigint column whose values fit is sent as int.
                if d.table_oid is None and all(v is None or -2 ** 31 <= v < 2 ** 31
                                               for v in values):
                    col = Column(name, T_INTN, 4)
                else:
                    col = Column(name, T_INTN, 8)
            elif oid == OID_FLOAT4:
                col = Column(name, T_FLTN, 4)
            elif oid == OID_FLOAT8:
                col = Column(name, T_FLTN, 8)
            elif oid == OID_NUMERIC:
                prec, scale = d.precision, d.scale
                if prec is not None and 0 < prec <= 38 and scale is not None and scale <= prec:
                    col = Column(name, T_NUMERICN, numeric_size(prec), prec, scale)
                else:
                    col = Column(name, T_FLTN, 8)
            elif oid in (OID_DATE, OID_TIMESTAMP, OID_TIMESTAMPTZ):
                col = Column(name, T_DATETIMN, 8)
            elif oid == OID_BYTEA:
                big = any(v is not None and len(v) > 8000 for v in values)
                col = Column(name, T_BIGVARBIN, 0xFFFF if big and self.tds72 else 8000)
            else:
                big = False
                for v in values:
                    if v is not None:
                        s = v if isinstance(v, str) else value_to_text(v)
                        if len(s) > 4000 and len(ucs2(s)) > 8000:
                            big = True
                            break
                size = 8000
                if d.internal_size and 0 < d.internal_size <= 4000 and \
                        oid in (OID_BPCHAR, OID_VARCHAR):
                    size = 2 * d.internal_size
                col = Column(name, T_NVARCHAR, 0xFFFF if big and self.tds72 else size)
            cols.append(col)
        return cols

    def lookup_domains(self, desc):
        want = {}
        for i, d in enumerate(desc):
            if d.table_oid and d.type_code == OID_INT2:
                key = (self.db, d.table_oid, d.table_column)
                if key not in self.domain_cache:
                    want[i] = key
        if want:
            cur = self.pg.cursor()
            cur.execute(
                "SELECT a.attrelid, a.attnum, t.typname FROM pg_catalog.pg_attribute a "
                "JOIN pg_catalog.pg_type t ON t.oid = a.atttypid "
                "WHERE (a.attrelid, a.attnum) IN (" +
                ",".join("(%d,%d)" % (k[1], k[2]) for k in want.values()) + ")")
            found = {(r[0], r[1]): r[2] for r in cur.fetchall()}
            cur.close()
            for key in want.values():
                self.domain_cache[key] = found.get((key[1], key[2]))
        out = {}
        for i, d in enumerate(desc):
            if d.table_oid and d.type_code == OID_INT2:
                out[i] = self.domain_cache.get((self.db, d.table_oid, d.table_column))
        return out

    def lookup_named_domains(self, toks, colnames):
        rels = referenced_relations(toks)
        if not rels:
            return {}
        key = (self.db, tuple(rels), tuple(sorted(set(c.lower() for c in colnames))))
        if key in self.domain_cache:
            return self.domain_cache[key]
        cur = self.pg.cursor()
        cur.execute(
            "SELECT a.attname, t.typname FROM pg_catalog.pg_attribute a "
            "JOIN pg_catalog.pg_type t ON t.oid = a.atttypid "
            "WHERE a.attrelid = ANY (SELECT to_regclass(r) FROM unnest(%s::text[]) r) "
            "AND a.attname = ANY (%s::text[]) AND NOT a.attisdropped "
            "AND t.typname IN ('tsql_bit', 'tsql_tinyint')", (rels, list(key[2])))
        found = {}
        for name, typ in cur.fetchall():
            found.setdefault(name, typ)
        cur.close()
        self.domain_cache[key] = found
        return found

    # ---- USE / transactions ---------------------------------------------------------------

    def use_database(self, name, resp):
        pgdb = name.lower()
        if pgdb == self.db:
            resp.done(0, 0, None)
            return
        try:
            conn = pg_connect(self.user, self.password, pgdb)
        except psycopg2.OperationalError as e:
            if "does not exist" in str(e):
                raise TdsError("Database '%s' does not exist. Make sure that the name is entered "
                               "correctly." % name, 911)
            raise TdsError(str(e).strip(), 916, 14)
        old = self.db_display
        self.pg.close()
        self.pg = conn
        self.db, self.db_display = pgdb, name
        self.domain_cache = {}
        resp.parts.append(env_token(1, name, old))
        resp.parts.append(self.info_token(5701, "Changed database context to '%s'." % name))
        resp.done(0, 0, None)

    def transaction(self, kind, resp):
        cur = self.pg.cursor()
        if kind == "begin":
            if not self.in_tran:
                cur.execute("BEGIN")
                self.in_tran = True
                resp.parts.append(env_bytes_token(8, struct.pack("<Q", self.spid), b""))
        else:
            if self.in_tran:
                cur.execute("COMMIT" if kind == "commit" else "ROLLBACK")
                self.in_tran = False
                resp.parts.append(env_bytes_token(10 if kind == "commit" else 9, b"",
                                                  struct.pack("<Q", self.spid)))
            elif kind == "commit":
                raise TdsError("The COMMIT TRANSACTION request has no corresponding BEGIN "
                               "TRANSACTION.", 3902)
            else:
                raise TdsError("The ROLLBACK TRANSACTION request has no corresponding BEGIN "
                               "TRANSACTION.", 3903)
        cur.close()
        resp.done(0, 0, None)

    def on_tm(self, data, reset):
        r = Reader(data, self.skip_all_headers(data))
        req = r.u16()
        resp = Response(self, TK_DONE)
        resp.parts.append(bytes(reset))
        try:
            if req == 5:
                self.transaction("begin", resp)
            elif req == 7:
                self.transaction("commit", resp)
            elif req == 8:
                self.transaction("rollback", resp)
            else:
                resp.done(0, 0, None)
        except TdsError as e:
            resp.error(e)
        except psycopg2.Error as e:
            resp.error(pg_error(e))
        self.send(resp.finish(final_tok=None))

    # ---- RESTORE / BACKUP -----------------------------------------------------------------

    def pg_tool(self, program, args, statement):
        """Runs psql or pg_dump as the logged-in role; a failure ends the T-SQL statement as
        SQL Server's error 3013 does, with the tool's last message."""
        env = dict(os.environ)
        env["PGPASSWORD"] = self.password
        env.pop("PGSERVICE", None)
        p = subprocess.run([program, "-h", PG_HOST, "-p", str(PG_PORT), "-U", self.user] + args,
                           env=env, stdin=subprocess.DEVNULL,
                           stdout=subprocess.PIPE, stderr=subprocess.PIPE, timeout=3600)
        if p.returncode != 0:
            msg = p.stderr.decode("utf-8", "replace").strip().splitlines()
            raise TdsError("%s is terminating abnormally. %s" %
                           (statement, msg[-1] if msg else "%s exit %d" % (program, p.returncode)), 3013)

    def restore(self, info, resp):
        name = info["db"]
        pgdb = name.lower()
        path = host_path(info["file"])
        log.info("spid %d: RESTORE %s from %s", self.spid, pgdb, path)
        if not os.path.isfile(path):
            raise TdsError("Cannot open backup device '%s'. Operating system error 2(The system "
                           "cannot find the file specified.)." % info["file"], 3201)
        cur = self.pg.cursor()
        cur.execute("SELECT 1 FROM pg_catalog.pg_database WHERE datname = %s", (pgdb,))
        exists = cur.fetchone() is not None
        if exists:
            if "REPLACE" not in info["with"]:
                cur.close()
                raise TdsError("Database '%s' already exists. Specify WITH REPLACE to overwrite "
                               "it. RESTORE DATABASE is terminating abnormally." % name, 1801)
            if pgdb == self.db:
                cur.close()
                raise TdsError("Exclusive access could not be obtained because the database is "
                               "in use.", 3101)
            cur.execute("DROP DATABASE %s WITH (FORCE)" % pg_ident(pgdb))
        cur.execute("CREATE DATABASE %s TEMPLATE template0 ENCODING 'UTF8' "
                    "LC_COLLATE 'C.UTF-8' LC_CTYPE 'C.UTF-8'" % pg_ident(pgdb))
        cur.close()
        try:
            conn = pg_connect(self.user, self.password, pgdb)
            try:
                run_compat(conn, pgdb)
            finally:
                conn.close()
            self.pg_tool("psql", ["-X", "-q", "-v", "ON_ERROR_STOP=1", "-d", pgdb, "-f", path],
                         "RESTORE DATABASE")
        except Exception as e:
            log.warning("spid %d: restore failed, dropping %s: %s", self.spid, pgdb, e)
            try:
                c2 = self.pg.cursor()
                c2.execute("DROP DATABASE IF EXISTS %s WITH (FORCE)" % pg_ident(pgdb))
                c2.close()
            except psycopg2.Error:
                pass
            if isinstance(e, TdsError):
                raise
            if isinstance(e, psycopg2.Error):
                raise pg_error(e)
            raise TdsError("RESTORE DATABASE is terminating abnormally. %s" % e, 3013)
        resp.parts.append(self.info_token(
            3014, "RESTORE DATABASE successfully processed the backup of database '%s'." % name))
        resp.done(0, 0, None)

    def backup(self, info, resp):
        pgdb = info["db"].lower()
        path = host_path(info["file"])
        folder = os.path.dirname(path) or "."
        log.info("spid %d: BACKUP %s to %s", self.spid, pgdb, path)
        if not os.path.isdir(folder):
            raise TdsError("Cannot open backup device '%s'. Operating system error 3(The system "
                           "cannot find the path specified.)." % info["file"], 3201)
        fd, tmp = tempfile.mkstemp(prefix=".backup-", dir=folder)
        os.close(fd)
        try:
            self.pg_tool("pg_dump", ["--no-owner", "--no-privileges", "--schema=dbo",
                                     "--schema=trk2", "-f", tmp, pgdb], "BACKUP DATABASE")
            os.chmod(tmp, 0o644)
            os.replace(tmp, path)
        finally:
            if os.path.exists(tmp):
                os.unlink(tmp)
        resp.parts.append(self.info_token(
            3014, "BACKUP DATABASE successfully processed database '%s'." % info["db"]))
        resp.done(0, 0, None)

    # ---- RPC --------------------------------------------------------------------------------

    def on_rpc(self, data, reset):
        r = Reader(data, self.skip_all_headers(data))
        calls = []
        while r.more():
            nlen = r.u16()
            if nlen == 0xFFFF:
                procid, pname = r.u16(), None
            else:
                procid, pname = None, r.take(nlen * 2).decode("utf-16-le", "replace")
            r.u16()   # option flags
            params = []
            while r.more() and r.peek() not in (0x80, 0xFE, 0xFF):
                name = r.take(r.u8() * 2).decode("utf-16-le", "replace")
                status = r.u8()
                info = read_type_info(r)
                value = read_value(r, info)
                params.append((name, status, info, value))
            calls.append((procid, pname, params))
            if r.more():
                r.u8()   # batch separator
        out = bytearray(reset)
        for i, (procid, pname, params) in enumerate(calls):
            out += self.call_proc(procid, pname, params, more=i < len(calls) - 1)
        self.send(bytes(out))

    PROC_IDS = {10: "sp_executesql", 11: "sp_prepare", 12: "sp_execute", 13: "sp_prepexec",
                15: "sp_unprepare"}

    def call_proc(self, procid, pname, params, more=False):
        proc = (pname or self.PROC_IDS.get(procid, "proc#%s" % procid)).lower()
        proc = proc.split(".")[-1].strip("[]")
        resp = Response(self, TK_DONEINPROC)
        retvals = []
        try:
            if proc == "sp_executesql":
                stmt = params[0][3] if params else ""
                named = bind_params(params[2:])
                log.info("spid %d: RPC sp_executesql %s %s", self.spid, shorten(stmt or ""),
                         shorten(repr(named), 300))
                self.run_batch(stmt or "", named, resp)
            elif proc in ("sp_prepare", "sp_prepexec"):
                # @handle OUTPUT, @params, @stmt [, @options] (sp_prepexec: then the values)
                decl = params[1][3] if len(params) > 1 else ""
                stmt = params[2][3] if len(params) > 2 else ""
                handle = self.next_handle
                self.next_handle += 1
                self.prepared[handle] = (stmt, decl)
                retvals.append((params[0][0], handle))
                log.info("spid %d: RPC %s #%d %s", self.spid, proc, handle, shorten(stmt or ""))
                if proc == "sp_prepexec":
                    named = bind_params(params[3:], decl)
                    self.run_batch(stmt or "", named, resp)
            elif proc == "sp_execute":
                handle = params[0][3] if params else None
                if handle not in self.prepared:
                    raise TdsError("Could not find prepared statement with handle %s." % handle,
                                   8179)
                stmt, decl = self.prepared[handle]
                named = bind_params(params[1:], decl)
                log.info("spid %d: RPC sp_execute #%s %s", self.spid, handle,
                         shorten(repr(named), 300))
                self.run_batch(stmt or "", named, resp)
            elif proc == "sp_unprepare":
                if params:
                    self.prepared.pop(params[0][3], None)
            else:
                raise TdsError("Could not find stored procedure '%s'." % (pname or proc), 2812)
        except TdsError as e:
            resp.error(e)
        except psycopg2.Error as e:
            resp.error(pg_error(e))
        resp.parts.append(struct.pack("<Bi", TK_RETURNSTATUS, 0 if not resp.failed else 1))
        for i, (name, value) in enumerate(retvals):
            body = struct.pack("<H", i) + b_varchar(name) + b"\x01" + \
                (struct.pack("<I", 0) if self.tds72 else struct.pack("<H", 0)) + \
                struct.pack("<H", 0x0001) + bytes([T_INTN, 4]) + b"\x04" + struct.pack("<i", value)
            resp.parts.append(bytes([TK_RETURNVALUE]) + body)
        return resp.finish(final_tok=TK_DONEPROC, more=more)


def referenced_relations(toks):
    """Names of the tables/views after FROM and JOIN in a statement (schema-qualified as written,
    lower case)."""
    sig = [t for t in toks if t.kind not in ("ws", "comment")]
    rels = []
    for i, t in enumerate(sig):
        if t.kind == "word" and t.text.upper() in ("FROM", "JOIN"):
            parts, j = [], i + 1
            while j < len(sig) and sig[j].kind in ("word", "bid", "qid"):
                parts.append(sig[j].text.strip('[]"').lower())
                if j + 1 < len(sig) and sig[j + 1].kind == "op" and sig[j + 1].text == ".":
                    j += 2
                else:
                    break
            if parts:
                name = ".".join(parts)
                if name not in rels:
                    rels.append(name)
    return rels


def bind_params(params, decl=None):
    """RPC parameters -> {lower-case name without @: python value}. Unnamed parameters take the
    names of the @params declaration, in order."""
    names = []
    if decl:
        names = [m.lower() for m in re.findall(r"@([A-Za-z0-9_#$]+)", decl)]
    out = {}
    for i, (name, _status, info, value) in enumerate(params):
        key = name.lstrip("@").lower() if name else (names[i] if i < len(names) else "p%d" % (i + 1))
        if isinstance(value, (bytes, bytearray)):
            value = psycopg2.Binary(bytes(value))
        out[key] = value
    return out


class Response(object):
    """Collects the tokens of one reply; the DONE tokens get their MORE flags at the end."""

    def __init__(self, session, done_tok):
        self.s = session
        self.done_tok = done_tok
        self.parts = []
        self.failed = False
        self.cancelled = False

    def result(self, cols, rows):
        s = self.s
        meta = bytearray(struct.pack("<BH", TK_COLMETADATA, len(cols)))
        for c in cols:
            meta += struct.pack("<I", 0) if s.tds72 else struct.pack("<H", 0)
            meta += struct.pack("<H", 0x0009)   # nullable, updatable unknown
            meta += c.typeinfo()
            meta += b_varchar(c.name[:128])
        self.parts.append(bytes(meta))
        buf = bytearray()
        for row in rows:
            buf.append(TK_ROW)
            for c, v in zip(cols, row):
                buf += c.encode(v)
        self.parts.append(bytes(buf))

    def done(self, curcmd, count, shown):
        status = 0
        if shown is not None:
            status |= DONE_COUNT
        if self.s.in_tran:
            status |= DONE_INXACT
        self.parts.append(("done", self.done_tok, status, curcmd, shown or 0))

    def error(self, e):
        self.failed = True
        log.info("spid %d: error %d: %s", self.s.spid, e.number, e.msg)
        self.parts.append(self.s.err_token(e))
        self.parts.append(("done", self.done_tok, DONE_ERROR, 0, 0))

    def finish(self, final_tok, more=False):
        """final_tok None: a SQL batch (the last DONE is final); else an RPC whose DONEPROC ends
        it (all DONEINPROC tokens then carry MORE)."""
        s = self.s
        # A cancelled reply just ends here: the attention itself is acknowledged once, by the
        # DONE(ATTN) the session sends when it takes the attention message off its queue.
        if final_tok is not None:
            self.parts.append(("done", final_tok, DONE_ERROR if self.failed else 0, 0, 0))
        if not any(isinstance(p, tuple) for p in self.parts):
            self.parts.append(("done", TK_DONE, 0, 0, 0))
        last = max(i for i, p in enumerate(self.parts) if isinstance(p, tuple))
        out = bytearray()
        for i, p in enumerate(self.parts):
            if isinstance(p, tuple):
                _, tok, status, curcmd, count = p
                if i != last or more:
                    status |= DONE_MORE
                out += s.done(tok, status, curcmd, count)
            else:
                out += p
        return bytes(out)


def pg_error(e):
    code = getattr(e, "pgcode", None) or ""
    diag = getattr(e, "diag", None)
    msg = (diag.message_primary if diag is not None and diag.message_primary else str(e)).strip()
    if diag is not None and diag.message_detail:
        msg += " " + diag.message_detail.strip()
    return TdsError(msg, PG_ERRNUM.get(code, 50000), 16, 1)


def pg_connect(user, password, db):
    conn = psycopg2.connect(host=PG_HOST, port=PG_PORT, user=user, password=password, dbname=db,
                            application_name="tds_server", connect_timeout=15)
    conn.autocommit = True
    return conn


def version_parts(v):
    parts = (v.split(".") + ["0", "0", "0"])[:3]
    try:
        return int(parts[0]) & 0xFF, int(parts[1]) & 0xFF, int(parts[2]) & 0xFFFF
    except ValueError:
        return 11, 0, 2100


def shorten(s, n=600):
    s = " ".join(s.split())
    return s if len(s) <= n else s[:n] + "..."


# ---------------------------------------------------------------------------------------------

class Handler(socketserver.BaseRequestHandler):
    def handle(self):
        self.request.setsockopt(socket.IPPROTO_TCP, socket.TCP_NODELAY, 1)
        Session(self.request, self.client_address).run()


class Server(socketserver.ThreadingTCPServer):
    allow_reuse_address = True
    daemon_threads = True


class BrowserHandler(socketserver.BaseRequestHandler):
    """SQL Server Browser (SSRP, UDP 1434): answers CLNT_BCAST_EX / CLNT_UCAST_EX (0x02, 0x03)
    with this server's one default instance, so a client's server list finds it."""
    def handle(self):
        data, sock = self.request
        if data[:1] in (b"\x02", b"\x03"):
            info = "ServerName;localhost;InstanceName;MSSQLSERVER;IsClustered;No;Version;%s;tcp;%d;;" % (
                Session.last_version, self.server.tds_port)
            body = info.encode("ascii")
            sock.sendto(b"\x05" + struct.pack("<H", len(body)) + body, self.client_address)


def main():
    ap = argparse.ArgumentParser(description="TDS (SQL Server protocol) stand-in on PostgreSQL")
    ap.add_argument("--host", default="127.0.0.1")
    ap.add_argument("--port", type=int, default=1433)
    ap.add_argument("--log", help="log file (default: stderr)")
    ap.add_argument("--pidfile")
    ap.add_argument("--debug", action="store_true")
    a = ap.parse_args()
    logging.basicConfig(filename=a.log, level=logging.DEBUG if a.debug else logging.INFO,
                        format="%(asctime)s %(levelname)s %(message)s")
    srv = Server((a.host, a.port), Handler)
    browser = socketserver.ThreadingUDPServer((a.host, 1434), BrowserHandler)
    browser.tds_port = a.port
    threading.Thread(target=browser.serve_forever, daemon=True).start()

    def on_term(_sig, _frame):
        raise SystemExit(0)
    signal.signal(signal.SIGTERM, on_term)
    if a.pidfile:
        with open(a.pidfile, "w") as f:
            f.write("%d\n" % os.getpid())
    log.info("listening on %s:%d (PostgreSQL at %s:%d)", a.host, a.port, PG_HOST, PG_PORT)
    try:
        srv.serve_forever()
    finally:
        if a.pidfile and os.path.exists(a.pidfile):
            os.unlink(a.pidfile)


if __name__ == "__main__":
    main()
