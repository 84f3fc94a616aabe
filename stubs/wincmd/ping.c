/* Stand-in for the Windows ping command, which this machine lacks: "ping host" sends four ICMP echo requests to
 * host (raw socket, or an ICMP datagram socket where raw ones are not allowed) and prints the replies and the
 * statistics as Windows' ping does. Built by CivilEssentialsLicenseTester.vbproj. */
#include <arpa/inet.h>
#include <netdb.h>
#include <netinet/ip.h>
#include <netinet/ip_icmp.h>
#include <poll.h>
#include <stdio.h>
#include <string.h>
#include <sys/socket.h>
#include <sys/time.h>
#include <unistd.h>

static unsigned short sum(const void *p, int n)
{
    const unsigned short *w = p;
    unsigned long s = 0;
    for (; n > 1; n -= 2) s += *w++;
    if (n) s += *(const unsigned char *)w;
    s = (s >> 16) + (s & 0xffff);
    return (unsigned short)~(s + (s >> 16));
}

static double now(void) { struct timeval t; gettimeofday(&t, NULL); return t.tv_sec * 1000.0 + t.tv_usec / 1000.0; }

int main(int argc, char **argv)
{
    struct addrinfo hints = { .ai_family = AF_INET }, *ai;
    struct sockaddr_in to;
    char ip[INET_ADDRSTRLEN], buf[1500];
    int s, raw = 1, seq, got = 0;
    if (argc < 2) { printf("Usage: ping host\n"); return 1; }
    if (getaddrinfo(argv[argc - 1], NULL, &hints, &ai)) {
        printf("Ping request could not find host %s. Please check the name and try again.\n", argv[argc - 1]);
        return 1;
    }
    to = *(struct sockaddr_in *)ai->ai_addr;
    inet_ntop(AF_INET, &to.sin_addr, ip, sizeof ip);
    if ((s = socket(AF_INET, SOCK_RAW, IPPROTO_ICMP)) < 0) { raw = 0; s = socket(AF_INET, SOCK_DGRAM, IPPROTO_ICMP); }
    if (s < 0) { perror("ping: socket"); return 1; }
    printf("\nPinging %s [%s] with 32 bytes of data:\n", argv[argc - 1], ip);
    for (seq = 1; seq <= 4; seq++) {
        char pkt[8 + 32] = { 0 };
        struct icmphdr *h = (struct icmphdr *)pkt;
        double t0 = now(), left = 1000;
        int ok = 0;
        h->type = ICMP_ECHO;
        h->un.echo.id = htons(getpid() & 0xffff);
        h->un.echo.sequence = htons(seq);
        h->checksum = sum(pkt, sizeof pkt);
        sendto(s, pkt, sizeof pkt, 0, (struct sockaddr *)&to, sizeof to);
        while (!ok && left > 0) {
            struct pollfd p = { s, POLLIN, 0 };
            if (poll(&p, 1, (int)left) <= 0) break;
            int n = recv(s, buf, sizeof buf, 0), hl = raw ? (buf[0] & 0x0f) * 4 : 0, ttl = raw ? ((struct iphdr *)buf)->ttl : 64;
            struct icmphdr *r = (struct icmphdr *)(buf + hl);
            if (n >= hl + 8 && r->type == ICMP_ECHOREPLY && ntohs(r->un.echo.sequence) == seq && (!raw || r->un.echo.id == h->un.echo.id)) {
                double ms = now() - t0;
                if (ms < 1) printf("Reply from %s: bytes=32 time<1ms TTL=%d\n", ip, ttl);
                else printf("Reply from %s: bytes=32 time=%dms TTL=%d\n", ip, (int)ms, ttl);
                ok = 1;
            }
            left = 1000 - (now() - t0);
        }
        if (!ok) printf("Request timed out.\n");
        got += ok;
        if (seq < 4 && now() - t0 < 1000) usleep((useconds_t)((1000 - (now() - t0)) * 1000));
    }
    printf("\nPing statistics for %s:\n    Packets: Sent = 4, Received = %d, Lost = %d (%d%% loss),\n", ip, got, 4 - got, (4 - got) * 25);
    return got ? 0 : 1;
}
