/* Stand-in for sony_idm.dll, the USB card reader: get_idm copies the ID (16 hex digits) of the
 * card lying on the reader into the caller's buffer and returns its length, or returns -1 when no
 * card lies there. A card lies on the reader while the file $SONY_IDM_CARD (default
 * /tmp/sony_idm_card) holds its ID: `echo 0123456789ABCDEF > /tmp/sony_idm_card` puts it on,
 * `rm /tmp/sony_idm_card` takes it off. The VB Declare returns Long, so the result is 64-bit. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>

long long get_idm(int pswd, char *s)
{
    const char *path = getenv("SONY_IDM_CARD");
    char id[64] = "";
    FILE *f = fopen(path && *path ? path : "/tmp/sony_idm_card", "r");
    int n = 0;
    (void)pswd;
    if (!f) return -1;
    if (fscanf(f, "%63s", id) != 1) id[0] = 0;
    fclose(f);
    while (id[n] && isxdigit((unsigned char)id[n])) n++;
    if (n != 16 || id[n]) return -1;
    for (n = 0; n < 16; n++) s[n] = toupper((unsigned char)id[n]);
    s[16] = 0;
    return 16;
}
