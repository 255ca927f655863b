/* Stand-in for the PC speaker behind kernel32's Beep, which mySpeaker imports with
   DllImport("kernel32.dll"); MailMergePRO.exe.config maps that import to this library under
   Mono, and the program's build compiles it beside MailMergePRO.exe. It plays nothing: it waits
   the beep's duration, as Beep does, and records the frequency and duration as one line in
   $STUBS_LOG (default /tmp/stubs-hosts.log). */
#include <stdio.h>
#include <stdlib.h>
#include <unistd.h>

int Beep(int freq, int dur)
{
	const char *path = getenv("STUBS_LOG");
	FILE *log = fopen(path ? path : "/tmp/stubs-hosts.log", "a");
	if (log)
	{
		fprintf(log, "Beep %d %d\n", freq, dur);
		fclose(log);
	}
	usleep(dur * 1000);
	return 1;
}
