#!/usr/bin/env bash
# Starts BizCardWEB on 127.0.0.1, in order: the database (MariaDB and the SQL Server stand-in, by
# db/start-db.sh), the SMTP sink, the directory server (slapd), the SAML identity provider
# stand-in, fastcgi-mono-server4 with the application "/" on src/, and nginx on port 8080 in front
# of it; then waits for the sign-in page and prints its address.
# Usage: ./start.sh [start|stop]    Run files and logs go to .run/.
set -euo pipefail
ROOT=$(cd "$(dirname "$0")" && pwd)
SRC=$ROOT/src
RUN=$ROOT/.run
HTTP_PORT=8080
FCGI_PORT=9000
SMTP_PORT=2525
SAML_IDP_PORT=8090
URL=http://127.0.0.1:$HTTP_PORT/cgi/Login.aspx

. "$ROOT/lib.sh"

stop() {
  stop_pid "$RUN/nginx.pid"
  stop_pid "$RUN/fastcgi.pid"
  stop_pid "$RUN/slapd.pid"
  stop_pid "$RUN/smtp.pid"
  stop_pid "$RUN/samlidp.pid"
  if [ -x "$ROOT/db/start-db.sh" ]; then "$ROOT/db/start-db.sh" stop; fi
}

case "${1:-start}" in
  stop) stop; echo "stopped"; exit 0 ;;
  start) ;;
  *) echo "usage: $0 [start|stop]" >&2; exit 2 ;;
esac
stop
mkdir -p "$RUN"

# The web application: build it into src/bin.
dotnet build "$SRC/BizCardWEB.vbproj" -nologo -v q >"$RUN/build.log" 2>&1 \
  || { grep -E "error " "$RUN/build.log" | sort -u | head -50 >&2; echo "build failed: $RUN/build.log" >&2; exit 1; }
# The import program the Import pages start (importDos.exe, delimportDos.exe), copied to src/.
dotnet build "$ROOT/importDos/importDos.vbproj" -nologo -v q >>"$RUN/build.log" 2>&1 \
  || { grep -E "error " "$RUN/build.log" | sort -u | head -50 >&2; echo "build failed: $RUN/build.log" >&2; exit 1; }
# The period change program the Kigawari_Launch page starts (stand-in stubs/Kigawari), copied to src/.
dotnet build "$ROOT/stubs/Kigawari/Kigawari.vbproj" -nologo -v q >>"$RUN/build.log" 2>&1 \
  || { grep -E "error " "$RUN/build.log" | sort -u | head -50 >&2; echo "build failed: $RUN/build.log" >&2; exit 1; }

# The renderer stand-in (stubs/renderer) for the native DLLs the preview imports: built with gcc
# and mapped in for each DLL name through the assembly's .config, where Mono reads <dllmap>.
gcc -shared -fPIC -O -o "$SRC/bin/librenderer.so" "$ROOT/stubs/renderer/renderer.c"
{
  echo "<configuration>"
  for d in quarinor.dll foropentype.dll UtfToPdf.DLL DllAuto.dll dllauto.dll DllAuto_u.dll; do
    echo "  <dllmap dll=\"$d\" target=\"$SRC/bin/librenderer.so\" />"
  done
  echo "</configuration>"
} >"$SRC/bin/BizCardWEB.dll.config"

# Folders the code writes to under its base directory (src/).
mkdir -p "$SRC/Log" "$SRC/Import" "$SRC/work/order" "$SRC/export" \
  "$SRC/upload/PersonnelData" "$SRC/upload/TempFile" "$SRC/cgi/html/back"
# The code writes exports to "Export\" and "\export\": one folder under both names.
[ -e "$SRC/Export" ] || ln -s export "$SRC/Export"

# 1. MariaDB and the SQL Server stand-in.
if [ -x "$ROOT/db/start-db.sh" ]; then "$ROOT/db/start-db.sh"; fi

# 2. The SMTP sink (Debian's python3-aiosmtpd, hence /usr/bin/python3): every message it receives
#    is written to .run/smtp.log.
PYTHONUNBUFFERED=1 nohup /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:$SMTP_PORT >"$RUN/smtp.log" 2>&1 &
echo $! >"$RUN/smtp.pid"
wait_port $SMTP_PORT

# 2b. The directory server that Authentication.aspx signs users in against (web.config LDServerString):
#     Debian's slapd with a fresh database of db/directory.ldif, administrator cn=admin (LDConnectionUserPwd).
if [ -x /usr/sbin/slapd ]; then
  rm -rf "$RUN/ldap" && mkdir -p "$RUN/ldap"
  cat >"$RUN/slapd.conf" <<CONF
include /etc/ldap/schema/core.schema
include /etc/ldap/schema/cosine.schema
include /etc/ldap/schema/inetorgperson.schema
pidfile $RUN/slapd.pid
modulepath /usr/lib/ldap
moduleload back_mdb
database mdb
suffix "dc=bizcard,dc=local"
rootdn "cn=admin,dc=bizcard,dc=local"
rootpw ldapadmin
directory $RUN/ldap
CONF
  /usr/sbin/slapadd -f "$RUN/slapd.conf" -l "$ROOT/db/directory.ldif" >"$RUN/slapd.log" 2>&1
  /usr/sbin/slapd -f "$RUN/slapd.conf" -h ldap://127.0.0.1:389/ >>"$RUN/slapd.log" 2>&1
  wait_port 389
fi

# 2c. The SAML identity provider stand-in (stubs/SamlIdP), where the SAML settings point.
dotnet build "$ROOT/stubs/SamlIdP/SamlIdP.vbproj" -nologo -v q -c Release -o "$RUN/samlidp" >"$RUN/samlidp-build.log" 2>&1 \
  || { cat "$RUN/samlidp-build.log" >&2; exit 1; }
nohup mono "$RUN/samlidp/SamlIdP.exe" $SAML_IDP_PORT "http://127.0.0.1:$HTTP_PORT/cgi/" "$ROOT/stubs/SamlIdP/idp-test.pfx" >"$RUN/samlidp.log" 2>&1 &
echo $! >"$RUN/samlidp.pid"
wait_port $SAML_IDP_PORT

# 3. The ASP.NET host. MONO_IOMAP=all lets the code's backslash paths stand.
MONO_IOMAP=all nohup fastcgi-mono-server4 --applications=/:"$SRC" --socket=tcp:127.0.0.1:$FCGI_PORT \
  --logfile="$RUN/fastcgi.log" >"$RUN/fastcgi.out" 2>&1 &
echo $! >"$RUN/fastcgi.pid"
wait_port $FCGI_PORT

# 4. nginx in front of it. The code links to its pages in more than one letter case (login.aspx,
# Login.aspx), as a case-blind server allows; each other case of a page's name is sent to its file
# (a name in its own case maps to "" and passes as it is).
{
  echo "map \$uri \$bizcard_page {"
  echo "  default \"\";"
  for f in "$SRC"/cgi/*.aspx; do
    n=$(basename "$f")
    printf '  "/cgi/%s" "";\n  "~*^/cgi/%s$" /cgi/%s;\n' "$n" "${n//./\\.}" "$n"
  done
  echo "}"
} >"$RUN/nginx-pages.conf"
cat >"$RUN/nginx.conf" <<CONF
daemon off;
pid $RUN/nginx.pid;
error_log $RUN/nginx_error.log;
events {}
http {
  access_log $RUN/nginx_access.log;
  client_body_temp_path $RUN/nginx_body;
  fastcgi_temp_path $RUN/nginx_fastcgi;
  proxy_temp_path $RUN/nginx_proxy;
  client_max_body_size 0;
  include $RUN/nginx-pages.conf;
  server {
    listen 127.0.0.1:$HTTP_PORT;
    root $SRC;
    location ~* ^/(Config|Log|Import)/ { return 403; }
    # the rows of a refused import (importDos, for Import_ErrorData) are no download
    location ~* ^/work/[^/]*_error_b\. { return 403; }
    # jQuery, which the scripts the pages emit use, from Debian's libjs-jquery.
    location /javascript/ { alias /usr/share/javascript/; }
    location / {
      if (\$bizcard_page != "") { rewrite ^ \$bizcard_page last; }
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
nohup nginx -c "$RUN/nginx.conf" >"$RUN/nginx.out" 2>&1 &
echo $! >"$RUN/nginx.pid"
wait_port $HTTP_PORT

# The first request compiles the pages: wait until the sign-in page answers.
for _ in $(seq 1 180); do
  code=$(curl -s -o /dev/null -w '%{http_code}' "$URL" || true)
  [ "$code" = "200" ] && break
  sleep 1
done
if [ "$code" != "200" ]; then
  echo "the sign-in page does not answer (HTTP $code); see $RUN/fastcgi.log and $RUN/nginx_error.log" >&2
  exit 1
fi
echo "BizCardWEB is running: $URL"
