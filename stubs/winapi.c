/* Stand-in for the Windows DLL functions that frmMain declares and calls, which Mono doesn't have: urlmon's
 * URLDownloadToFileA, wininet's DeleteUrlCacheEntryA and kernel32's Sleep. src/App.config maps those DLLs to this
 * library. Downloads go through libcurl, which honours the http_proxy setting. */
#include <curl/curl.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

/* Fetches the URL into the named file (a backslash in its name is read as '/'): 0 when it got the file, else a
 * non-zero error, leaving no file. */
int URLDownloadToFileA(int caller, const char *url, const char *file_name, int reserved, int callback)
{
    char *path = strdup(file_name), *part = malloc(strlen(file_name) + 6);
    for (char *c = path; *c; c++)
        if (*c == '\\')
            *c = '/';
    sprintf(part, "%s.part", path);
    int result = -1;
    FILE *out = fopen(part, "wb");
    CURL *curl = curl_easy_init();
    if (out && curl) {
        curl_easy_setopt(curl, CURLOPT_URL, url);
        curl_easy_setopt(curl, CURLOPT_WRITEDATA, out);
        curl_easy_setopt(curl, CURLOPT_FAILONERROR, 1L);
        result = curl_easy_perform(curl);
    }
    if (curl)
        curl_easy_cleanup(curl);
    if (out)
        fclose(out);
    if (result == 0 && rename(part, path) != 0)
        result = -1;
    if (result != 0)
        remove(part);
    free(part);
    free(path);
    return result;
}

/* Nothing is cached, so there is nothing to clear. */
int DeleteUrlCacheEntryA(const char *url)
{
    return 1;
}

void Sleep(int milliseconds)
{
    usleep(milliseconds * 1000);
}
