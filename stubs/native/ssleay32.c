/* Stand-in for the two functions of ssleay32.dll (OpenSSL 1.0) that OpenSSL 3 no longer has as
   functions: SSL_library_init and SSLv23_client_method. opensslStream calls them; App.config sends
   these two here and the rest of ssleay32/libeay32 to the machine's libssl.so.3/libcrypto.so.3. */
#include <dlfcn.h>
#include <stddef.h>

static void *libssl(void)
{
    static void *handle;
    if (!handle)
        handle = dlopen("libssl.so.3", RTLD_NOW | RTLD_GLOBAL);
    return handle;
}

int SSL_library_init(void)
{
    int (*init)(unsigned long long, const void *) =
        (int (*)(unsigned long long, const void *))dlsym(libssl(), "OPENSSL_init_ssl");
    return init(0, NULL);
}

const void *SSLv23_client_method(void)
{
    const void *(*method)(void) = (const void *(*)(void))dlsym(libssl(), "TLS_client_method");
    return method();
}
