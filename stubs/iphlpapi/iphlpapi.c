/* Stand-in for SendARP of Windows' iphlpapi.dll, the one function of it that the program calls,
 * built as libiphlpapi.so beside the program, where Mono looks for DllImport("iphlpapi.dll").
 * It sends no packet: it answers from this machine's own interfaces and the kernel's ARP table. */
#include <ifaddrs.h>
#include <netinet/in.h>
#include <arpa/inet.h>
#include <netpacket/packet.h>
#include <stdio.h>
#include <string.h>

#define ERROR_BAD_NET_NAME 67

/* The MAC of the interface that holds the address, when one of this machine's interfaces does. */
static int own_mac(unsigned int dest, unsigned char *mac)
{
    struct ifaddrs *all, *a, *b;
    int found = 0;
    if (getifaddrs(&all) != 0)
        return 0;
    for (a = all; a && !found; a = a->ifa_next) {
        if (!a->ifa_addr || a->ifa_addr->sa_family != AF_INET ||
            ((struct sockaddr_in *)a->ifa_addr)->sin_addr.s_addr != dest)
            continue;
        for (b = all; b && !found; b = b->ifa_next) {
            if (b->ifa_addr && b->ifa_addr->sa_family == AF_PACKET && strcmp(a->ifa_name, b->ifa_name) == 0) {
                memcpy(mac, ((struct sockaddr_ll *)b->ifa_addr)->sll_addr, 6);
                found = 1;
            }
        }
    }
    freeifaddrs(all);
    return found;
}

/* The MAC of a complete entry of the kernel's ARP table for the address. */
static int arp_mac(unsigned int dest, unsigned char *mac)
{
    char line[256], ip[64], hw[64];
    unsigned int type, flags, m[6];
    int found = 0, i;
    FILE *f = fopen("/proc/net/arp", "r");
    if (!f)
        return 0;
    fgets(line, sizeof line, f);
    while (!found && fgets(line, sizeof line, f)) {
        if (sscanf(line, "%63s %x %x %63s", ip, &type, &flags, hw) == 4 && flags != 0 &&
            inet_addr(ip) == dest &&
            sscanf(hw, "%x:%x:%x:%x:%x:%x", &m[0], &m[1], &m[2], &m[3], &m[4], &m[5]) == 6) {
            for (i = 0; i < 6; i++)
                mac[i] = (unsigned char)m[i];
            found = 1;
        }
    }
    fclose(f);
    return found;
}

/* DestIP is an IPv4 address in network byte order; SrcIP is not used. */
int SendARP(unsigned int DestIP, unsigned int SrcIP, unsigned char *pMacAddr, unsigned int *PhyAddrLen)
{
    unsigned char mac[6];
    (void)SrcIP;
    if (!own_mac(DestIP, mac) && !arp_mac(DestIP, mac))
        return ERROR_BAD_NET_NAME;
    memcpy(pMacAddr, mac, 6);
    *PhyAddrLen = 6;
    return 0;
}
