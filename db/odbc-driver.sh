#!/usr/bin/env bash
# Registers the ODBC driver that the DSN in src/Config/BCPConfig.xml names, "MariaDB Unicode BizCardWEB":
# Debian's odbc-mariadb 3.1.15 driver (libmaodbc.so, amd64) with its count of UTF-16 code units mended,
# installed as /usr/local/lib/odbc/libmaodbc-bizcard.so and entered in /etc/odbcinst.ini. Runs as root;
# does nothing when the mended driver is already there.
#
# Why: the driver counts the UTF-16 code units of a wide string with libmariadb's utf16le mb_charlen,
# which is handed a whole code unit but looks at its low byte only, so every unit whose low byte is
# 0xD8-0xDB (務 U+52D9, 勘 U+52D8, ...) is taken for the lead of a surrogate pair and the unit after it
# goes uncounted. SQLGetData(SQL_C_WCHAR), which is how System.Data.Odbc reads every text column and
# whose returned length it trusts, then comes back one unit short for each such character (総務部 is
# read as 総務), and a wide parameter holding one is sent with the string's terminating NUL. No
# connection option, driver manager setting or Debian version avoids it. The three calls of that
# count (in the driver's SqlwcsCharLen and SqlwcsOctetLen) are replaced by its value for a UTF-16
# code unit, 2 bytes.
set -euo pipefail
NAME="MariaDB Unicode BizCardWEB"
SRC=/usr/lib/x86_64-linux-gnu/odbc/libmaodbc.so
SRC_SHA=1361e86cc5bfcbfda8742ebb2e9b983e48d65076ea85d12ad8eaaba519807f6b
DEST=/usr/local/lib/odbc/libmaodbc-bizcard.so
DEST_SHA=3177cac504f6de50f77f2c8e3b15b5c330eed15edda892322e14f2ac3f2b4320

sha() { sha256sum "$1" 2>/dev/null | cut -d' ' -f1; }

if [ "$(sha "$DEST")" != "$DEST_SHA" ] && [ "$(sha "$SRC")" != "$SRC_SHA" ]; then
  # Another build (another architecture or version): the stock driver stands under the name.
  echo "warning: $SRC is not the odbc-mariadb 3.1.15-3 amd64 build that $0 mends; using it as it is" >&2
  DEST=$(odbcinst -q -d -n "MariaDB Unicode" | sed -n 's/^Driver=//p')
elif [ "$(sha "$DEST")" != "$DEST_SHA" ]; then
  mkdir -p "$(dirname "$DEST")"
  tmp=$(mktemp "$DEST.XXXXXX")
  cp "$SRC" "$tmp"
  # offset: the bytes written there (mov $2,%eax and no-ops in place of the mb_charlen call)
  patch_at() { printf "$2" | dd of="$tmp" bs=1 seek=$(($1)) conv=notrunc status=none; }
  patch_at 0x28cc0 '\xb8\x02\x00\x00\x00\x0f\x1f\x40\x00\x0f\x1f\x40\x00'   # SqlwcsCharLen
  patch_at 0x2be7f '\xb8\x02\x00\x00\x00\x90'                               # SqlwcsOctetLen, octets
  patch_at 0x2be8d '\xb8\x02\x00\x00\x00\x90'                               # SqlwcsOctetLen, step
  if [ "$(sha "$tmp")" != "$DEST_SHA" ]; then rm -f "$tmp"; echo "mending $SRC failed" >&2; exit 1; fi
  chmod 644 "$tmp"
  mv -f "$tmp" "$DEST"
fi

# Threading=2: the driver manager lets one call at a time use a connection and its statements. The
# driver does not guard them itself, and the runtime's finalizer frees a statement (COM_STMT_CLOSE)
# while a page still works on its connection: the two packets were then written into each other.
if ! odbcinst -q -d -n "$NAME" 2>/dev/null | tr '\n' ' ' | grep -q "Driver=$DEST Threading=2 "; then
  printf '[%s]\nDescription=MariaDB Connector/ODBC(Unicode), UTF-16 lengths mended\nDriver=%s\nThreading=2\n' \
    "$NAME" "$DEST" | odbcinst -i -d -r >/dev/null
fi
