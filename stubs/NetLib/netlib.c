/* Stand-in for the phone's native socket library NetLib, as SchedLibClient declares it:
 * plain TCP and TLS (OpenSSL) sockets. A socket call returns a handle, or a negative value
 * with the error text in the caller's buffer; recv waits at most the given seconds and
 * returns 0 then, a negative value on an error or a closed connection, else the bytes read. */
#include <errno.h>
#include <netdb.h>
#include <poll.h>
#include <stdio.h>
#include <string.h>
#include <sys/socket.h>
#include <time.h>
#include <unistd.h>
#include <openssl/ssl.h>
#include <openssl/err.h>

#define ERRLEN 1024   /* the caller's StringBuilder holds 1024 characters */
#define MAXFD 65536

static SSL *ssls[MAXFD];
static SSL_CTX *ctx;

static int tcp_connect(const char *host, int port, char *err)
{
    struct addrinfo hints, *res, *ai;
    char service[16];
    int fd = -1, rc;

    memset(&hints, 0, sizeof hints);
    hints.ai_family = AF_UNSPEC;
    hints.ai_socktype = SOCK_STREAM;
    snprintf(service, sizeof service, "%d", port);
    rc = getaddrinfo(host, service, &hints, &res);
    if (rc != 0) {
        snprintf(err, ERRLEN, "Can't resolve %s: %s", host, gai_strerror(rc));
        return -1;
    }
    for (ai = res; ai; ai = ai->ai_next) {
        fd = socket(ai->ai_family, ai->ai_socktype, ai->ai_protocol);
        if (fd < 0)
            continue;
        if (connect(fd, ai->ai_addr, ai->ai_addrlen) == 0)
            break;
        close(fd);
        fd = -1;
    }
    freeaddrinfo(res);
    if (fd < 0)
        snprintf(err, ERRLEN, "Can't connect to %s:%d: %s", host, port, strerror(errno));
    else if (fd >= MAXFD) {
        close(fd);
        snprintf(err, ERRLEN, "Too many sockets");
        fd = -1;
    }
    return fd;
}

/* 1 when data can be read within the seconds, 0 on timeout, -1 on error */
static int wait_readable(int fd, int seconds)
{
    struct pollfd p = { fd, POLLIN, 0 };
    struct timespec now, end;
    int rc;

    clock_gettime(CLOCK_MONOTONIC, &end);
    end.tv_sec += seconds;
    do {   /* the runtime's signals interrupt poll: wait on for the rest of the time */
        clock_gettime(CLOCK_MONOTONIC, &now);
        rc = poll(&p, 1, (int)((end.tv_sec - now.tv_sec) * 1000 + (end.tv_nsec - now.tv_nsec) / 1000000));
    } while (rc < 0 && errno == EINTR);
    return rc < 0 ? -1 : rc;
}

int PLAINsocket(const char *host, int port, char *err)
{
    return tcp_connect(host, port, err);
}

int PLAINsend(int sock, const char *buf, int *err)
{
    ssize_t n;

    do
        n = send(sock, buf, strlen(buf), MSG_NOSIGNAL);
    while (n < 0 && errno == EINTR);
    *err = n < 0 ? errno : 0;
    return (int)n;
}

int PLAINrecv(int sock, char *buf, int seconds, int *err)
{
    ssize_t n;
    int rc = wait_readable(sock, seconds);

    buf[0] = 0;
    *err = 0;
    if (rc <= 0) {
        if (rc < 0)
            *err = errno;
        return rc;
    }
    do
        n = recv(sock, buf, ERRLEN - 1, 0);
    while (n < 0 && errno == EINTR);
    if (n <= 0) {
        *err = n < 0 ? errno : ECONNRESET;
        return -1;
    }
    buf[n] = 0;
    return (int)n;
}

int PLAINsocketclose(int sock, int *err)
{
    int rc = close(sock);
    *err = rc < 0 ? errno : 0;
    return rc;
}

int sslsocket(const char *host, int port, char *err)
{
    SSL *ssl;
    int fd;

    if (!ctx) {
        ctx = SSL_CTX_new(TLS_client_method());
        if (!ctx) {
            snprintf(err, ERRLEN, "Can't set up TLS");
            return -1;
        }
    }
    fd = tcp_connect(host, port, err);
    if (fd < 0)
        return -1;
    ssl = SSL_new(ctx);
    SSL_set_fd(ssl, fd);
    SSL_set_tlsext_host_name(ssl, host);
    if (SSL_connect(ssl) != 1) {
        snprintf(err, ERRLEN, "TLS handshake with %s:%d failed: %s", host, port,
                 ERR_error_string(ERR_get_error(), NULL));
        SSL_free(ssl);
        close(fd);
        return -1;
    }
    ssls[fd] = ssl;
    return fd;
}

int sslsend(int sock, const char *buf, int *err)
{
    int n;

    if (sock < 0 || sock >= MAXFD || !ssls[sock]) {
        *err = EBADF;
        return -1;
    }
    n = SSL_write(ssls[sock], buf, (int)strlen(buf));
    *err = n <= 0 ? SSL_get_error(ssls[sock], n) : 0;
    return n <= 0 ? -1 : n;
}

int sslrecv(int sock, char *buf, int seconds, int *err)
{
    int n, rc;

    buf[0] = 0;
    *err = 0;
    if (sock < 0 || sock >= MAXFD || !ssls[sock]) {
        *err = EBADF;
        return -1;
    }
    if (!SSL_pending(ssls[sock])) {
        rc = wait_readable(sock, seconds);
        if (rc <= 0) {
            if (rc < 0)
                *err = errno;
            return rc;
        }
    }
    n = SSL_read(ssls[sock], buf, ERRLEN - 1);
    if (n <= 0) {
        *err = SSL_get_error(ssls[sock], n);
        return -1;
    }
    buf[n] = 0;
    return n;
}

int sslsocketclose(int sock, int *err)
{
    *err = 0;
    if (sock >= 0 && sock < MAXFD && ssls[sock]) {
        SSL_shutdown(ssls[sock]);
        SSL_free(ssls[sock]);
        ssls[sock] = NULL;
    }
    return PLAINsocketclose(sock, err);
}
