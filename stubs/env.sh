# Shared by test.sh and start.sh: installs the Debian packages a new machine lacks, sets the
# Windows sign-in stand-in (gss-ntlmssp reads stubs/signin/ntlm_user) and starts the SQL Server
# stand-in.
export NTLM_USER_FILE="$PWD/stubs/signin/ntlm_user" MONO_IOMAP=all

install_packages() {
    local need=""
    for p in mono-complete xvfb xauth gss-ntlmssp libtiff-tools imagemagick; do
        dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
    done
    if [ -n "$need" ]; then
        apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null || return 1
    fi
}

# start_sql_server DATA_DIR PORT [--create Name=script.sql ...]: sets SQL_PID once it listens.
start_sql_server() {
    local data=$1 port=$2 log
    shift 2
    log="$data/sqlserver.log"
    mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe --data "$data" --port "$port" "$@" >"$log" 2>&1 &
    SQL_PID=$!
    for _ in $(seq 1 100); do
        grep -q "listening" "$log" && return 0
        kill -0 "$SQL_PID" 2>/dev/null || break
        sleep 0.2
    done
    echo "SQL Server stand-in did not start:"; cat "$log"
    return 1
}
