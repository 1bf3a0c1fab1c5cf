# Sourced by scripts/test.sh, start.sh and example.sh: installs what is missing from Debian's
# packages and starts what the program and its tests need. Safe to run again: the SQL Server Agent
# stand-in starts afresh, the database (unless the caller sets fresh_db), the display and the FTP
# server are kept.
top=$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)

packages="mono-devel libmono-system-windows-forms4.0-cil libgdiplus xvfb xauth ftp python3-pyftpdlib mariadb-server"
missing=$(for p in $packages; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$missing" ]; then
    apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq --no-install-recommends $missing >/dev/null
fi

# A display for Windows Forms: the caller's, else a virtual one.
if [ -z "${DISPLAY:-}" ]; then
    export DISPLAY=:99
    pgrep -f "Xvfb :99" >/dev/null || { Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 & sleep 1; }
fi
# The Job Start database: MariaDB on this machine, database and user jobstart, loaded from the
# schema and seed files when it holds no tables yet, or when the caller sets fresh_db.
pgrep -x mariadbd >/dev/null || service mariadb start >/dev/null
mariadb -e "CREATE DATABASE IF NOT EXISTS jobstart;
    CREATE USER IF NOT EXISTS 'jobstart'@'localhost' IDENTIFIED BY 'jobstart';
    CREATE USER IF NOT EXISTS 'jobstart'@'127.0.0.1' IDENTIFIED BY 'jobstart';
    GRANT ALL ON jobstart.* TO 'jobstart'@'localhost';
    GRANT ALL ON jobstart.* TO 'jobstart'@'127.0.0.1';"
if [ -n "${fresh_db:-}" ] || [ -z "$(mariadb -N -e 'SHOW TABLES' jobstart)" ]; then
    cat "$top/001_DatabaseDAL/sql/JobStart.sql" "$top/001_DatabaseDAL/sql/JobStartSeed.sql" | mariadb jobstart
fi

# The SQL Server Agent stand-in on 127.0.0.1:14330 (the seeded server name), started afresh.
dotnet build -nologo -v q "$top/stubs/SqlAgent/SqlAgent.vbproj" >/dev/null
pkill -f "SqlAgent.exe 14330" || true
mono "$top/stubs/SqlAgent/bin/Debug/net48/SqlAgent.exe" 14330 "$top/stubs/SqlAgent/agent.txt" >/dev/null 2>&1 &
for i in $(seq 50); do (echo > /dev/tcp/127.0.0.1/14330) 2>/dev/null && break; sleep 0.2; done

# Lets the program's paths with backslashes work under Mono.
export MONO_IOMAP=all

# FTP server for the FTP classes: Debian's pyftpdlib on 127.0.0.1:2121, one user, root $FTP_ROOT.
export FTP_ROOT=${FTP_ROOT:-/tmp/jobstart-ftp}
mkdir -p "$FTP_ROOT/transfer"
if ! pgrep -f "pyftpdlib -i 127.0.0.1 -p 2121" >/dev/null; then
    /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -w -d "$FTP_ROOT" -u ftpuser -P 'ftp#pass1' >/dev/null 2>&1 &
    sleep 1
fi
# The stand-in for Windows' ftp.exe comes ahead of Debian's ftp on PATH.
export PATH="$top/stubs/ftp:$PATH"
