/*
 * Stand-in for the ECAT-2610 on its console port; no device is rebuilt here.
 * Usage: ecat2610-device LINK LOG TABLE [VERSION]
 * Opens a pseudo-terminal and links its slave end as LINK (e.g. COM1 in the
 * configurator's folder, which Mono opens for port "COM1"). Everything
 * received is appended to LOG. A SHOW0 line is answered with a banner holding
 * "Ver. " and VERSION (default 2.50). The lines received between START and
 * STOP are written to TABLE, each ending in CR as sent, so a download can be
 * checked line by line.
 */
#define _GNU_SOURCE
#include <fcntl.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <termios.h>
#include <unistd.h>

int main(int argc, char **argv)
{
    int master, slave;
    struct termios t;
    FILE *log, *table = NULL;
    char line[4096], buf[256], banner[128];
    size_t used = 0;
    ssize_t n, i;
    if (argc < 4) {
        fprintf(stderr, "usage: %s LINK LOG TABLE [VERSION]\n", argv[0]);
        return 2;
    }
    master = posix_openpt(O_RDWR | O_NOCTTY);
    if (master < 0 || grantpt(master) || unlockpt(master)) {
        perror("pty");
        return 1;
    }
    /* Held open so the master never reads EIO while the configurator is disconnected. */
    slave = open(ptsname(master), O_RDWR | O_NOCTTY);
    tcgetattr(slave, &t);
    cfmakeraw(&t);
    tcsetattr(slave, TCSANOW, &t);
    unlink(argv[1]);
    if (symlink(ptsname(master), argv[1])) {
        perror(argv[1]);
        return 1;
    }
    log = fopen(argv[2], "ab");
    snprintf(banner, sizeof banner, "\r\nECAT-2610 console stand-in\r\nFirmware Ver. %s\r\n",
             argc > 4 ? argv[4] : "2.50");
    while ((n = read(master, buf, sizeof buf)) > 0) {
        fwrite(buf, 1, n, log);
        fflush(log);
        for (i = 0; i < n; i++) {
            if (buf[i] != '\r' && buf[i] != '\n') {
                if (used < sizeof line - 1)
                    line[used++] = buf[i];
                continue;
            }
            line[used] = 0;
            if (table && strcmp(line, "STOP") == 0) {
                fclose(table);
                table = NULL;
            } else if (table) {
                fprintf(table, "%s%c", line, buf[i]);
                fflush(table);
            } else if (strcmp(line, "START") == 0) {
                table = fopen(argv[3], "wb");
            } else if (strcmp(line, "SHOW0") == 0) {
                if (write(master, banner, strlen(banner)) < 0)
                    perror("write");
            }
            used = 0;
        }
    }
    return 0;
}
