/*
 * Stand-in for tdxmoem, the licence DLL that OemInfo (006) asks through NativeMethods. There is
 * no licence here: OEM_Request always refuses, and OEM_GetText gives the message that says so.
 * Built by the build into bin/libtdxmoem.so, where Mono looks for the library "tdxmoem".
 */
#include <string.h>

#define OEMTEXT_MESSAGE (-1)

int OEM_Request(void *check_buffer)
{
    (void)check_buffer;
    return 0;
}

void OEM_Release(void)
{
}

int OEM_GetText(int text_id, char *buffer, int size)
{
    const char *text = text_id == OEMTEXT_MESSAGE
        ? "No licence for LANMELIX is available on this computer." : "";
    int len = (int)strlen(text);
    if (size <= 0)
        return 0;
    if (len > size - 1)
        len = size - 1;
    memcpy(buffer, text, len);
    buffer[len] = '\0';
    return len;
}
