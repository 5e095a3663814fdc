/* Stand-in for the Futronic FS80 desktop reader's library (ftrScanAPI.dll), which can't be had
 * here, as the reader itself is missing. The finger on the reader is the binary PGM (P5) image
 * that the environment variable REPIDX_DEDO names; with none set, no device opens.
 * Built as libftrScanAPI.so, which Mono finds for the DllImport name "ftrScanAPI.dll". */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef struct { int width, height; unsigned char *pixels; } Device;
typedef struct { int nWidth, nHeight, nImageSize; } FTRSCAN_IMAGE_SIZE;

void *ftrScanOpenDevice(void)
{
    const char *path = getenv("REPIDX_DEDO");
    FILE *f = path ? fopen(path, "rb") : NULL;
    int w, h, max;
    Device *d;
    if (!f) return NULL;
    if (fscanf(f, "P5 %d %d %d", &w, &h, &max) != 3 || w <= 0 || h <= 0 || fgetc(f) == EOF) { fclose(f); return NULL; }
    d = malloc(sizeof(Device));
    d->width = w; d->height = h; d->pixels = malloc((size_t)w * h);
    if (fread(d->pixels, 1, (size_t)w * h, f) != (size_t)w * h) { free(d->pixels); free(d); d = NULL; }
    fclose(f);
    return d;
}

void ftrScanCloseDevice(void *handle)
{
    Device *d = handle;
    if (d) { free(d->pixels); free(d); }
}

/* A finger is present when the image is not even. */
int ftrScanIsFingerPresent(void *handle, void *frameParameters)
{
    Device *d = handle;
    int i;
    (void)frameParameters;
    if (!d) return 0;
    for (i = 1; i < d->width * d->height; i++)
        if (d->pixels[i] != d->pixels[0]) return 1;
    return 0;
}

int ftrScanGetImageSize(void *handle, FTRSCAN_IMAGE_SIZE *size)
{
    Device *d = handle;
    if (!d) return 0;
    size->nWidth = d->width; size->nHeight = d->height; size->nImageSize = d->width * d->height;
    return 1;
}

int ftrScanGetFrame(void *handle, unsigned char *buffer, void *frameParameters)
{
    Device *d = handle;
    (void)frameParameters;
    if (!d) return 0;
    memcpy(buffer, d->pixels, (size_t)d->width * d->height);
    return 1;
}
