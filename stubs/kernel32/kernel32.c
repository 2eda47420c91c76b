/*
 * Stand-in for the four kernel32.dll functions the project calls (CreateFileW, CreateEvent,
 * WaitForSingleObject, CloseHandle), for Mono on Linux where kernel32.dll cannot be had.
 * Each assembly that declares them maps kernel32.dll to this library with a <dllmap> in its
 * own .config file. The Mono symbols are resolved from the running mono process, so the
 * library is built against Mono's headers only and is not linked to a Mono runtime.
 */
#include <errno.h>
#include <fcntl.h>
#include <poll.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>
#include <mono/metadata/appdomain.h>
#include <mono/metadata/class.h>
#include <mono/metadata/loader.h>
#include <mono/metadata/metadata.h>
#include <mono/metadata/object.h>

#define INVALID_HANDLE_VALUE ((void *)(intptr_t)-1)
#define ERROR_PATH_NOT_FOUND 3
#define WAIT_OBJECT_0 0
#define WAIT_TIMEOUT 0x102
#define WAIT_FAILED 0xFFFFFFFF
#define INFINITE 0xFFFFFFFF

/* System.IO.MonoIO.Open(string, FileMode, FileAccess, FileShare, FileOptions, out MonoIOError) */
static MonoMethod *find_monoio_open(void)
{
    static MonoMethod *open_method;
    MonoClass *monoio;
    MonoMethod *method;
    void *iter = NULL;
    if (open_method)
        return open_method;
    monoio = mono_class_from_name(mono_get_corlib(), "System.IO", "MonoIO");
    while (monoio && (method = mono_class_get_methods(monoio, &iter))) {
        MonoMethodSignature *sig = mono_method_signature(method);
        void *piter = NULL;
        MonoType *first;
        if (strcmp(mono_method_get_name(method), "Open") != 0 || mono_signature_get_param_count(sig) != 6)
            continue;
        first = mono_signature_get_params(sig, &piter);
        if (mono_type_get_type(first) == MONO_TYPE_STRING)
            return open_method = method;
    }
    return NULL;
}

static int starts_with(const mono_unichar2 *text, const char *prefix)
{
    for (; *prefix; text++, prefix++)
        if (*text != (mono_unichar2)*prefix)
            return 0;
    return 1;
}

/* The Win32 access, share and disposition codes match FileAccess (by their high bits),
 * FileShare and FileMode. */
void *CreateFileW(const mono_unichar2 *name, uint32_t access, uint32_t share, void *security,
                  uint32_t disposition, uint32_t flags, void *template_file)
{
    MonoMethod *open_method = find_monoio_open();
    MonoObject *exc = NULL;
    MonoObject *result;
    int32_t mode = (int32_t)disposition, file_access = 0, file_share = (int32_t)share, options = 0;
    int32_t error = 0;
    void *args[6];
    void *handle;
    if (starts_with(name, "\\\\?\\UNC\\")) {
        errno = ERROR_PATH_NOT_FOUND; /* a network share: this machine has none */
        return INVALID_HANDLE_VALUE;
    }
    if (starts_with(name, "\\\\?\\"))
        name += 4;
    if (access & 0x80000000u)
        file_access |= 1; /* GENERIC_READ -> FileAccess.Read */
    if (access & 0x40000000u)
        file_access |= 2; /* GENERIC_WRITE -> FileAccess.Write */
    if (access & 0x10000000u)
        file_access = 3; /* GENERIC_ALL -> FileAccess.ReadWrite */
    if (!open_method) {
        errno = ERROR_PATH_NOT_FOUND;
        return INVALID_HANDLE_VALUE;
    }
    args[0] = mono_string_from_utf16((mono_unichar2 *)name);
    args[1] = &mode;
    args[2] = &file_access;
    args[3] = &file_share;
    args[4] = &options;
    args[5] = &error;
    result = mono_runtime_invoke(open_method, NULL, args, &exc);
    handle = (exc || !result) ? INVALID_HANDLE_VALUE : *(void **)mono_object_unbox(result);
    /* Mono keeps errno as the thread's last Win32 error for SetLastError = true. */
    errno = handle == INVALID_HANDLE_VALUE ? (error ? error : ERROR_PATH_NOT_FOUND) : 0;
    return handle;
}

/* The ANSI form. Mono passes the string of a VB Declare (ByVal String, marshalled as VBByRefStr)
 * as UTF-8 even when the Declare says Unicode, so such an assembly maps CreateFileW here. */
void *CreateFileA(const char *name, uint32_t access, uint32_t share, void *security,
                  uint32_t disposition, uint32_t flags, void *template_file)
{
    MonoString *wide = mono_string_new(mono_domain_get(), name);
    return CreateFileW(mono_string_chars(wide), access, share, security, disposition, flags, template_file);
}

/* A named auto-reset event: a FIFO named after the event in the temp folder, held open for
 * reading and writing. Another process signals it by writing one byte; a wait takes one. */
void *CreateEvent(void *security, int manual_reset, int initial_state, const char *name)
{
    const char *tmp = getenv("TMPDIR");
    char path[4096];
    size_t len = (size_t)snprintf(path, sizeof path, "%s/", tmp && *tmp ? tmp : "/tmp");
    int fd;
    for (; name && *name && len < sizeof path - 1; name++)
        path[len++] = (*name == '\\' || *name == '/') ? '_' : *name;
    path[len] = 0;
    if (mkfifo(path, 0666) != 0 && errno != EEXIST)
        return NULL;
    fd = open(path, O_RDWR);
    if (fd < 0)
        return NULL;
    if (initial_state && write(fd, "1", 1) != 1) {
        close(fd);
        return NULL;
    }
    return (void *)(intptr_t)(fd + 1);
}

/* A signal that breaks a wait may be the runtime asking this thread to stop (an abort, or
 * shutdown): a call into managed code lets it do so. False when that call raised. */
static int managed_checkpoint(void)
{
    static MonoMethod *sleep_method;
    MonoObject *exc = NULL;
    int32_t zero = 0;
    void *args[1];
    if (!sleep_method) {
        MonoClass *thread = mono_class_from_name(mono_get_corlib(), "System.Threading", "Thread");
        MonoMethod *method;
        void *iter = NULL;
        while (thread && (method = mono_class_get_methods(thread, &iter))) {
            MonoMethodSignature *sig = mono_method_signature(method);
            void *piter = NULL;
            if (strcmp(mono_method_get_name(method), "Sleep") == 0 && mono_signature_get_param_count(sig) == 1 &&
                mono_type_get_type(mono_signature_get_params(sig, &piter)) == MONO_TYPE_I4)
                sleep_method = method;
        }
        if (!sleep_method)
            return 1;
    }
    args[0] = &zero;
    mono_runtime_invoke(sleep_method, NULL, args, &exc);
    return exc == NULL;
}

int64_t WaitForSingleObject(void *handle, uint32_t timeout)
{
    struct pollfd pfd;
    char signal;
    int ready;
    pfd.fd = (int)(intptr_t)handle - 1;
    pfd.events = POLLIN;
    if (pfd.fd < 0)
        return WAIT_FAILED;
    while ((ready = poll(&pfd, 1, timeout == INFINITE ? -1 : (int)timeout)) < 0 && errno == EINTR)
        if (!managed_checkpoint())
            return WAIT_FAILED;
    if (ready == 0)
        return WAIT_TIMEOUT;
    if (ready < 0 || read(pfd.fd, &signal, 1) != 1)
        return WAIT_FAILED;
    return WAIT_OBJECT_0;
}

intptr_t CloseHandle(void *handle)
{
    return close((int)(intptr_t)handle - 1) == 0;
}
