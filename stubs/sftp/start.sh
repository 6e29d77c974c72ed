#!/bin/bash
# Stand-in für den SFTP-Server des Herstellers (auch für den Lizenzserver, ohne Lizenzliste): Debians OpenSSH
# auf Port 22 (sFTPport), Konto und Host wie sFTPuser/sFTPpwd/sFTPhost in src/Modul_Start.vb. Als root, mehrfach aufrufbar.
set -e
cd "$(dirname "$0")"
SRC=../../src
wert() { sed -n "s/.*$1 As String = \"\([^\"]*\)\".*/\1/p" $SRC/Modul_Start.vb; }
U=$(wert sFTPuser) P=$(wert sFTPpwd) H=$(wert sFTPhost)
V=$(sed -n 's:.*<Version>\([0-9]*\)\..*:\1:p' $SRC/syroraBIMeasyWizard.vbproj)

# Inhalt: home/MM_BE/<Version>/ mit web.ini (UTF-16 mit BOM) und webNNNN.zip aus pakete/
rm -rf home && mkdir -p home/MM_BE/$V
python3 -c 'import sys; open(sys.argv[2], "w", encoding="utf-16", newline="\r\n").write(open(sys.argv[1], encoding="utf-8").read())' pakete/web.ini home/MM_BE/$V/web.ini
for d in pakete/web*/; do (cd $d && python3 -m zipfile -c ../../home/MM_BE/$V/$(basename $d).zip *); done
chmod -R a+rX home

# Konto (der Name passt nicht zu useradd, daher direkt), Passwort, Host-Eintrag
awk -F: -v u="$U" '$1 != u' /etc/passwd > /etc/passwd.neu && cat /etc/passwd.neu > /etc/passwd && rm /etc/passwd.neu
echo "$U:x:6022:65534::$PWD/home:/usr/sbin/nologin" >> /etc/passwd
echo "$U:$P" | chpasswd
grep -q " $H\$" /etc/hosts || echo "127.0.0.1 $H" >> /etc/hosts

cat > /etc/ssh/sshd_config.d/mm_be-sftp.conf <<END
Match User "$U"
	ForceCommand internal-sftp
END
mkdir -p /run/sshd && ssh-keygen -A
if [ -f /run/sshd.pid ] && kill -0 "$(cat /run/sshd.pid)" 2>/dev/null; then kill -HUP "$(cat /run/sshd.pid)"; else /usr/sbin/sshd; fi
