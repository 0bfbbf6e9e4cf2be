#!/usr/bin/env bash
# Starts a throw-away vsftpd on 127.0.0.1 for the tests and the tries (needs root): user
# ${FTP_TEST_USER:-ftptest}, password ${FTP_TEST_PASS:-ftptest}, home ${FTP_TEST_DIR:-/tmp/ftptest},
# port ${FTP_TEST_PORT:-2121}, passive mode, at most 4 MB/s a transfer (so that a test can stop one
# midway). Does nothing when the port already answers.
set -euo pipefail
USER_NAME="${FTP_TEST_USER:-ftptest}"; PASS="${FTP_TEST_PASS:-ftptest}"
DIR="${FTP_TEST_DIR:-/tmp/ftptest}"; PORT="${FTP_TEST_PORT:-2121}"
if (exec 3<>"/dev/tcp/127.0.0.1/$PORT") 2>/dev/null; then exit 0; fi
id "$USER_NAME" >/dev/null 2>&1 || useradd -M -d "$DIR" -s /bin/sh "$USER_NAME"
echo "$USER_NAME:$PASS" | chpasswd
mkdir -p "$DIR" /var/run/vsftpd/empty
chown "$USER_NAME" "$DIR"
CONF="$(mktemp /tmp/vsftpd.XXXXXX.conf)"
cat > "$CONF" <<CONF
listen=YES
listen_ipv6=NO
listen_address=127.0.0.1
listen_port=$PORT
background=YES
anonymous_enable=NO
local_enable=YES
write_enable=YES
local_umask=022
local_root=$DIR
chroot_local_user=YES
allow_writeable_chroot=YES
check_shell=NO
pasv_enable=YES
pasv_address=127.0.0.1
pasv_min_port=40000
pasv_max_port=40100
seccomp_sandbox=NO
secure_chroot_dir=/var/run/vsftpd/empty
pam_service_name=vsftpd
use_localtime=NO
local_max_rate=4000000
CONF
vsftpd "$CONF"
for i in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$PORT") 2>/dev/null && exit 0; sleep 0.1; done
echo "vsftpd did not start" >&2; exit 1
