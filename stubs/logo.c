/*
 * Stand-in for logo.dll (a native Windows DLL, not to be had here), built as liblogo.so beside the
 * exe. The pixels come in as w * h RGBA quadruples. countcolor counts their distinct colours;
 * makelogo and makelogo2 (two-colour images) run-length encode them back into the same buffer
 * behind a 13-byte header and return the number of bytes written. The encoding is this stand-in's
 * own:
 *   header:   "LOGO", kind (1 makelogo, 2 makelogo2), width and height (2 bytes each, little
 *             endian), location, protect, two zero bytes.
 *   makelogo:  runs of four bytes: count (1 to 255), R, G, B.
 *   makelogo2: the first pixel's colour and the other colour (R, G, B each), then run lengths
 *             (0 to 255) alternating between the two, starting with the first; a run longer than
 *             255 goes on after a zero-length run of the other colour.
 */
#include <stdlib.h>
#include <string.h>

#define HEADER_SIZE 13

static int compare_pixels(const void *a, const void *b)
{
    unsigned int x = *(const unsigned int *)a, y = *(const unsigned int *)b;
    return (x > y) - (x < y);
}

int countcolor(unsigned char *data, int w, int h)
{
    int n = w * h, count = 0, i;
    unsigned int *pixels;

    if (n <= 0)
        return 0;
    pixels = malloc(n * sizeof(unsigned int));
    if (pixels == NULL)
        return -1;
    memcpy(pixels, data, n * sizeof(unsigned int));
    qsort(pixels, n, sizeof(unsigned int), compare_pixels);
    for (i = 0; i < n; i++)
        if (i == 0 || pixels[i] != pixels[i - 1])
            count++;
    free(pixels);
    return count;
}

static int same_rgb(const unsigned char *a, const unsigned char *b)
{
    return a[0] == b[0] && a[1] == b[1] && a[2] == b[2];
}

/* In a two-colour image every pixel that is not of the first colour counts as the other one. */
static int is_colour(const unsigned char *pixel, unsigned char colours[2][3], int colour)
{
    return same_rgb(pixel, colours[0]) == (colour == 0);
}

static void put_header(unsigned char *out, int kind, int w, int h, int location, int protect)
{
    memcpy(out, "LOGO", 4);
    out[4] = (unsigned char)kind;
    out[5] = (unsigned char)(w & 0xFF);
    out[6] = (unsigned char)(w >> 8);
    out[7] = (unsigned char)(h & 0xFF);
    out[8] = (unsigned char)(h >> 8);
    out[9] = (unsigned char)location;
    out[10] = (unsigned char)protect;
    out[11] = 0;
    out[12] = 0;
}

/* The encoding is built in a scratch buffer, since it can grow past pixels not yet read. */
static int finish(unsigned char *data, unsigned char *out, int length)
{
    memcpy(data, out, length);
    free(out);
    return length;
}

int makelogo(unsigned char *data, int w, int h, int location, int protect)
{
    int n = w * h, length = HEADER_SIZE, i = 0;
    unsigned char *out = malloc(HEADER_SIZE + 4 * (size_t)(n > 0 ? n : 0));

    if (out == NULL)
        return -1;
    put_header(out, 1, w, h, location, protect);
    while (i < n) {
        unsigned char *pixel = data + 4 * i;
        int run = 1;
        while (i + run < n && run < 255 && same_rgb(pixel, data + 4 * (i + run)))
            run++;
        out[length++] = (unsigned char)run;
        memcpy(out + length, pixel, 3);
        length += 3;
        i += run;
    }
    return finish(data, out, length);
}

int makelogo2(unsigned char *data, int w, int h, int location, int protect)
{
    int n = w * h, length = HEADER_SIZE + 6, i = 0, colour = 0;
    unsigned char *out = malloc(HEADER_SIZE + 6 + 2 * (size_t)(n > 0 ? n : 0));
    unsigned char colours[2][3];

    if (out == NULL)
        return -1;
    put_header(out, 2, w, h, location, protect);
    memset(colours, 0, sizeof colours);
    if (n > 0)
        memcpy(colours[0], data, 3);
    memcpy(colours[1], colours[0], 3);
    for (i = 0; i < n; i++)
        if (!same_rgb(data + 4 * i, colours[0])) {
            memcpy(colours[1], data + 4 * i, 3);
            break;
        }
    memcpy(out + HEADER_SIZE, colours, 6);
    i = 0;
    while (i < n) {
        int run = 0;
        while (i + run < n && run < 255 && is_colour(data + 4 * (i + run), colours, colour))
            run++;
        out[length++] = (unsigned char)run;
        i += run;
        if (run < 255 || i == n)
            colour = 1 - colour;
        else
            out[length++] = 0;
    }
    return finish(data, out, length);
}
