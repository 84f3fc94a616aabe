/* Stand-in for LMGR11.DLL, the FLEXlm licence client library that 006's LM_CLIEN.vb declares.
 * It answers as a client whose licence server cannot be reached: every checkout fails with its error code
 * and error text, heartbeats fail, nothing is signed (LC_CRYPTSTR makes no licence). The host id is read
 * from this machine. Built into liblmgr11.so by CivilEssentialsLicense.vbproj; Mono binds the
 * Declare ... Lib "LMGR11.DLL" to it through the dllmap in CivilEssentialsLicense.dll.config. */
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define LM_NOCONFFILE (-1)   /* no licence file or server given */
#define LM_CANTCONNECT (-15) /* the licence server cannot be reached */
#define LM_BADPARAM (-42)
#define LM_NOKEYDATA (-43)   /* no vendor keys: nothing can be signed */
#define HOSTID_ETHER 2
#define MAXJOBS 1024

struct job { int used, err; char text[1024]; };
static struct job jobs[MAXJOBS];
static char last[1024] = "";

static int copyout(char *buf, short *len, const char *s)
{
    int n = (int)strlen(s);
    if (len && *len >= 0 && n > *len) n = *len;
    if (buf) { memcpy(buf, s, n); buf[n] = 0; }
    if (len) *len = (short)n;
    return n;
}

short LP_SETUP(char *name, int *c1, int *c2, int *c3, int *c4, int *x1, int *x2)
{
    return 0; /* nothing to set up here: the server is first asked at checkout */
}

short LP_CHECKOUT(int policy, char *feature, char *version, int nlic, char *path, int *lpH)
{
    int h;
    const char *p = path && *path ? path : getenv("SELDADOR_LICENSE_FILE");
    if (!p || !*p) p = getenv("LM_LICENSE_FILE");
    for (h = 0; h < MAXJOBS && jobs[h].used; h++) ;
    if (h == MAXJOBS) h = 0;
    jobs[h].used = 1;
    if (!p || !*p) {
        jobs[h].err = LM_NOCONFFILE;
        snprintf(jobs[h].text, sizeof jobs[h].text, "Cannot find license file.\nFeature:       %s\nLicense path:  (none)\nFLEXlm error:  %d",
                 feature ? feature : "", LM_NOCONFFILE);
    } else {
        jobs[h].err = LM_CANTCONNECT;
        snprintf(jobs[h].text, sizeof jobs[h].text, "Cannot connect to license server system.\nFeature:       %s\nVersion:       %s\nLicense path:  %s\nFLEXlm error:  %d",
                 feature ? feature : "", version ? version : "", p, LM_CANTCONNECT);
    }
    strcpy(last, jobs[h].text);
    if (lpH) *lpH = h + 1;
    return (short)jobs[h].err;
}

static struct job *find(int *lpH)
{
    return lpH && *lpH >= 1 && *lpH <= MAXJOBS && jobs[*lpH - 1].used ? &jobs[*lpH - 1] : NULL;
}

short LP_CHECKIN(int *lpH)
{
    struct job *j = find(lpH);
    if (j) j->used = 0;
    return 0;
}

short LP_ERRSTRING(int *lpH, char *buf, short *len)
{
    struct job *j = find(lpH);
    copyout(buf, len, j ? j->text : last);
    return j ? (short)j->err : 0;
}

short LP_HEARTBEAT(int *lpH, int *reconn, int *minutes)
{
    struct job *j = find(lpH);
    snprintf(last, sizeof last, "Cannot connect to license server system.\nFLEXlm error:  %d", LM_CANTCONNECT);
    if (j) strcpy(j->text, last);
    return LM_CANTCONNECT;
}

/* The Ethernet address of this machine's first network interface by name (loopback left out), as 12 hex digits. */
short LC_HOSTID(int type, char *buf, short *len)
{
    char path[300], mac[64], id[13] = "";
    struct dirent **e;
    int k, n = type == HOSTID_ETHER ? scandir("/sys/class/net", &e, NULL, alphasort) : -1;
    for (k = 0; k < n; k++) {
        FILE *f;
        int i, m = 0;
        snprintf(path, sizeof path, "/sys/class/net/%s/address", e[k]->d_name);
        if (!*id && e[k]->d_name[0] != '.' && strcmp(e[k]->d_name, "lo") && (f = fopen(path, "r"))) {
            if (fgets(mac, sizeof mac, f))
                for (i = 0; mac[i] && m < 12; i++)
                    if (mac[i] != ':' && mac[i] != '\n') id[m++] = mac[i];
            id[m] = 0;
            fclose(f);
            if (m != 12 || !strcmp(id, "000000000000")) id[0] = 0;
        }
        free(e[k]);
    }
    if (n > 0) free(e);
    if (!*id) return LM_BADPARAM;
    copyout(buf, len, id);
    return 0;
}

short LC_CRYPTSTR(char *in, char *out, short *outlen, char *err, short *errlen, int vendor)
{
    snprintf(last, sizeof last, "No vendor keys: a licence cannot be signed here.\nFLEXlm error:  %d", LM_NOKEYDATA);
    copyout(err, errlen, last);
    return LM_NOKEYDATA;
}

/* The text of the last error; the caller's marshaller frees the copy. */
char *lt_errstring(void)
{
    return strdup(last);
}
