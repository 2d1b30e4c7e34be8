/* Stand-in for Windows' wininet.dll: InternetGetConnectedState only, as the form declares it
   (ByRef Integer, ByVal Integer, returning Integer: 32-bit DWORD and BOOL). Connected, with the LAN flag,
   while a non-loopback interface is up and running; else not connected. */
#include <ifaddrs.h>
#include <net/if.h>
#include <stddef.h>

#define INTERNET_CONNECTION_LAN 0x2

int InternetGetConnectedState(unsigned int *flags, unsigned int reserved)
{
    struct ifaddrs *list, *i;
    int connected = 0;
    (void)reserved;
    *flags = 0;
    if (getifaddrs(&list) != 0)
        return 0;
    for (i = list; i != NULL; i = i->ifa_next)
        if ((i->ifa_flags & IFF_UP) && (i->ifa_flags & IFF_RUNNING) && !(i->ifa_flags & IFF_LOOPBACK))
            connected = 1;
    freeifaddrs(list);
    if (connected)
        *flags = INTERNET_CONNECTION_LAN;
    return connected;
}
