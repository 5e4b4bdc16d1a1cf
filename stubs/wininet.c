/*
 * Stand-in for the Windows library wininet.dll, which Mono cannot load on Linux.
 * basWeb declares InternetGetConnectedState from it; built as libwininet.so beside
 * IxriVia.exe, Mono finds it there. It does the real work on Linux: the machine counts as
 * connected when a network interface other than loopback is up.
 */
#include <ifaddrs.h>
#include <net/if.h>
#include <stddef.h>

#define INTERNET_CONNECTION_LAN 0x02

int InternetGetConnectedState(int *lpdwFlags, int dwReserved)
{
    struct ifaddrs *list, *ifa;
    int connected = 0;

    (void)dwReserved;
    if (lpdwFlags != NULL)
        *lpdwFlags = 0;
    if (getifaddrs(&list) != 0)
        return 0;
    for (ifa = list; ifa != NULL; ifa = ifa->ifa_next) {
        if ((ifa->ifa_flags & IFF_UP) && !(ifa->ifa_flags & IFF_LOOPBACK))
            connected = 1;
    }
    freeifaddrs(list);
    if (connected && lpdwFlags != NULL)
        *lpdwFlags = INTERNET_CONNECTION_LAN;
    return connected;
}
