#!/usr/bin/env bash
# Starts or stops the stand-ins that the program and its tests reach on this machine (127.0.0.1):
#   stubs/TdsServer  - the SQL Server stand-in on port 1433, over the SQLite file stubs/run/mail.sqlite
#   python3 -m smtpd - Python's own SMTP debugging server on port 25 (needs root), no code of ours
#   stubs/RegistrationService - the registration web service (licence server) on port 8089; it always refuses
# Output and process ids go to stubs/run/. Usage: bash stubs/standins.sh start|stop
cd "$(dirname "$0")" || exit 1
mkdir -p run
stop() { for f in run/*.pid; do [ -f "$f" ] && kill "$(cat "$f")" 2>/dev/null; rm -f "$f"; done; true; }
case "${1:-start}" in
  start)
    stop
    dotnet build -v q -nologo TdsServer/TdsServer.csproj >run/build.log || { cat run/build.log; exit 1; }
    mono TdsServer/bin/Debug/net48/TdsServer.exe run/mail.sqlite 1433 >run/tds.log 2>&1 & echo $! >run/tds.pid
    python3 -u -m smtpd -n -c DebuggingServer 127.0.0.1:25 >run/smtp.log 2>&1 & echo $! >run/smtp.pid
    python3 RegistrationService/registration_service.py 8089 >run/registration.log 2>&1 & echo $! >run/registration.pid
    sleep 2 ;;
  stop) stop ;;
esac
