/* Stand-in for DSRegAFM.dll, the program's registration and licence DLL (native, Windows only,
 * not to be had here). It never registers: every command answers "not registered, trial not
 * expired", as a new install sees it, shows nothing, leaves the challenge as it was given and
 * takes no serial. The program's licence check stays in force. */
#include <string.h>

#define DR_NOTREGISTERED_NOTEXPIRED 2

int DoReg(int hwndParent, int nShow, unsigned char *szChallenge)
{
    (void)hwndParent; (void)nShow; (void)szChallenge;
    return DR_NOTREGISTERED_NOTEXPIRED;
}

static int copy_out(char *sz, int nSize, const char *value)
{
    if (sz == 0 || nSize <= 0)
        return 0;
    strncpy(sz, value, (size_t)nSize - 1);
    sz[nSize - 1] = 0;
    return (int)strlen(sz);
}

/* The stand-in holds no product data: both names come back empty. */
int GetProductName(char *szProductName, int nSize) { return copy_out(szProductName, nSize, ""); }
int GetProductVersion(char *szProductVersion, int nSize) { return copy_out(szProductVersion, nSize, ""); }

/* Nothing to finish before the program closes. */
int CanClose(int hwndParent) { (void)hwndParent; return 1; }
