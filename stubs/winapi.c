/* Stand-in for the Windows API that DSS calls (user32, kernel32, iphlpapi), which can't be had
 * here. Built into libuser32.so, libkernel32.so and libiphlpapi.so; Mono finds them on
 * LD_LIBRARY_PATH. The workstation lock is not rebuilt: it is only reported on stderr. */
#include <stdio.h>
#include <stdint.h>
#include <string.h>
#include <arpa/inet.h>

int LockWorkStation(void)
{
    fprintf(stderr, "LockWorkStation: the workstation is locked\n");
    return 1;
}

static uint32_t execution_state;

uint32_t SetThreadExecutionState(uint32_t flags)
{
    uint32_t previous = execution_state;
    execution_state = flags;
    return previous;
}

/* The MAC address of DestIP from the kernel's neighbour table; 67 (ERROR_BAD_NET_NAME) when it
 * is not there. */
int SendARP(uint32_t DestIP, uint32_t SrcIP, void *pMacAddr, uint32_t *PhyAddrLen)
{
    char wanted[INET_ADDRSTRLEN], line[256], ip[64], mac[64];
    unsigned int type, flags, b[6];
    int found = 0;
    FILE *arp = fopen("/proc/net/arp", "r");
    (void)SrcIP;
    if (!arp || *PhyAddrLen < 6) { if (arp) fclose(arp); return 67; }
    inet_ntop(AF_INET, &DestIP, wanted, sizeof wanted);
    while (!found && fgets(line, sizeof line, arp)) {
        if (sscanf(line, "%63s 0x%x 0x%x %63s", ip, &type, &flags, mac) == 4 && (flags & 2) &&
            strcmp(ip, wanted) == 0 &&
            sscanf(mac, "%x:%x:%x:%x:%x:%x", &b[0], &b[1], &b[2], &b[3], &b[4], &b[5]) == 6) {
            for (int i = 0; i < 6; i++) ((unsigned char *)pMacAddr)[i] = (unsigned char)b[i];
            *PhyAddrLen = 6;
            found = 1;
        }
    }
    fclose(arp);
    return found ? 0 : 67;
}
