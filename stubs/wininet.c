/*
 * Stand-in for wininet.dll, which cannot be had off Windows: only InternetCheckConnectionA, the one
 * function modLM_SendXML declares. It really tries a TCP connection to the URL's host and port (the
 * port in the URL, else 80 for http and 443 for https) and returns nonzero when it connects, 0 when
 * it cannot. Built by the library's project into libwininet.so, where Mono looks for "wininet.dll".
 */
#include <netdb.h>
#include <stdio.h>
#include <string.h>
#include <sys/socket.h>
#include <unistd.h>

int InternetCheckConnectionA(const char *url, int flags, int reserved)
{
    char host[256] = "", port[16] = "80";
    const char *start, *end, *colon;
    struct addrinfo hints, *list, *item;
    int connected = 0;
    (void)flags;
    (void)reserved;
    if (url == NULL || (start = strstr(url, "://")) == NULL)
        return 0;
    if (strncmp(url, "https", 5) == 0)
        strcpy(port, "443");
    start += 3;
    end = start + strcspn(start, "/?#");
    if (memchr(start, '@', end - start) != NULL)
        start = (const char *)memchr(start, '@', end - start) + 1;
    if (*start == '[') {                       /* [IPv6]:port */
        start++;
        colon = memchr(start, ']', end - start);
        if (colon == NULL)
            return 0;
        snprintf(host, sizeof host, "%.*s", (int)(colon - start), start);
        colon = (colon + 1 < end && colon[1] == ':') ? colon + 1 : NULL;
    } else {
        colon = memchr(start, ':', end - start);
        snprintf(host, sizeof host, "%.*s", (int)((colon ? colon : end) - start), start);
    }
    if (colon != NULL && end - colon > 1)
        snprintf(port, sizeof port, "%.*s", (int)(end - colon - 1), colon + 1);
    memset(&hints, 0, sizeof hints);
    hints.ai_family = AF_UNSPEC;
    hints.ai_socktype = SOCK_STREAM;
    if (getaddrinfo(host, port, &hints, &list) != 0)
        return 0;
    for (item = list; item != NULL && !connected; item = item->ai_next) {
        int fd = socket(item->ai_family, item->ai_socktype, item->ai_protocol);
        if (fd < 0)
            continue;
        connected = connect(fd, item->ai_addr, item->ai_addrlen) == 0;
        close(fd);
    }
    freeaddrinfo(list);
    return connected;
}
