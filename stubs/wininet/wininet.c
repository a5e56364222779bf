/*
 * Stand-in for Windows' wininet.dll cookie calls (InternetSetCookie, InternetGetCookie), which
 * the program makes through P/Invoke. Not part of the product. Mono finds this library,
 * libwininet.so, for "wininet.dll" in the program folder.
 *
 * Cookies are kept in a text file, one "url<TAB>name=value" a line: $PCSUITE_COOKIES, or
 * ~/.pcsuite-cookies. Setting a cookie replaces the one with the same URL and name; getting gives
 * "name=value" pairs of the URL joined with "; ", as wininet does.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

static void cookie_file(char *path, size_t size)
{
    const char *file = getenv("PCSUITE_COOKIES");
    if (file && *file)
        snprintf(path, size, "%s", file);
    else
        snprintf(path, size, "%s/.pcsuite-cookies", getenv("HOME") ? getenv("HOME") : "/tmp");
}

int InternetSetCookie(const char *url, const char *name, const char *data)
{
    char path[4096], tmp[4200], line[8192], key[4200];
    FILE *in, *out;
    if (!url || !data)
        return 0;
    cookie_file(path, sizeof path);
    snprintf(tmp, sizeof tmp, "%s.new", path);
    snprintf(key, sizeof key, "%s\t%s=", url, name ? name : "");
    out = fopen(tmp, "w");
    if (!out)
        return 0;
    in = fopen(path, "r");
    if (in)
    {
        while (fgets(line, sizeof line, in))
            if (strncmp(line, key, strlen(key)) != 0)
                fputs(line, out);
        fclose(in);
    }
    fprintf(out, "%s%s\n", key, data);
    fclose(out);
    return rename(tmp, path) == 0;
}

int InternetGetCookie(const char *url, const char *name, char *data, int *size)
{
    char path[4096], line[8192], result[8192] = "";
    size_t prefix = strlen(url ? url : "");
    FILE *in;
    (void)name; /* wininet doesn't use the name: it gives all cookies of the URL */
    if (!url || !size)
        return 0;
    cookie_file(path, sizeof path);
    in = fopen(path, "r");
    if (!in)
        return 0;
    while (fgets(line, sizeof line, in))
    {
        if (strncmp(line, url, prefix) != 0 || line[prefix] != '\t')
            continue;
        line[strcspn(line, "\n")] = 0;
        if (*result)
            strncat(result, "; ", sizeof result - strlen(result) - 1);
        strncat(result, line + prefix + 1, sizeof result - strlen(result) - 1);
    }
    fclose(in);
    if (!*result)
        return 0;
    if (!data || (int)strlen(result) + 1 > *size)
    {
        *size = (int)strlen(result) + 1;
        return 0;
    }
    strcpy(data, result);
    *size = (int)strlen(result) + 1;
    return 1;
}
