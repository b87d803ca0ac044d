/* Stand-in for Windows' wininet.dll on Linux: only InternetGetConnectedState, which StarGit calls
 * through DllImport("wininet.dll"). Built as wininet.dll.so beside StarGit.dll, where .NET's
 * probing finds it. TRUE with INTERNET_CONNECTION_LAN when an interface other than loopback is
 * up, else FALSE. */
#include <ifaddrs.h>
#include <net/if.h>
#include <stddef.h>

#define INTERNET_CONNECTION_LAN 0x02

int InternetGetConnectedState(int *description, int reserved)
{
    struct ifaddrs *list, *i;
    int connected = 0;
    (void)reserved;
    if (description != NULL)
        *description = 0;
    if (getifaddrs(&list) != 0)
        return 0;
    for (i = list; i != NULL; i = i->ifa_next)
        if ((i->ifa_flags & IFF_UP) && !(i->ifa_flags & IFF_LOOPBACK))
            connected = 1;
    freeifaddrs(list);
    if (connected && description != NULL)
        *description = INTERNET_CONNECTION_LAN;
    return connected;
}
