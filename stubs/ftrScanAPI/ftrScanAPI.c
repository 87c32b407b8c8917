/* Stand-in for the Futronic FS80 reader's driver (ftrScanAPI.dll), a device that can't be had here.
 * A finger on the glass is a greyscale image file (binary PGM, "P5") named by the environment
 * variable FTRSCAN_IMAGE; with none named, or one that can't be read, opening the device fails, as
 * with no reader plugged in. Pixels are handed over as the sensor gives them: dark ridges high.
 * Build: gcc -shared -fPIC -o libftrScanAPI.so ftrScanAPI.c */
#include <stdio.h>
#include <stdlib.h>

typedef struct { int width, height, size; } FTRSCAN_IMAGE_SIZE;
typedef struct { int width, height; unsigned char *pixels; } Finger;

static int skip_blanks(FILE *f) {
    int c;
    while ((c = fgetc(f)) != EOF) {
        if (c == '#') { while ((c = fgetc(f)) != EOF && c != '\n') ; }
        else if (c != ' ' && c != '\t' && c != '\r' && c != '\n') { ungetc(c, f); return 1; }
    }
    return 0;
}

void *ftrScanOpenDevice(void) {
    const char *name = getenv("FTRSCAN_IMAGE");
    FILE *f = name ? fopen(name, "rb") : NULL;
    Finger *finger = NULL;
    int maxval = 0;
    if (!f) return NULL;
    finger = calloc(1, sizeof(Finger));
    if (fgetc(f) == 'P' && fgetc(f) == '5' && skip_blanks(f) && fscanf(f, "%d", &finger->width) == 1 &&
        skip_blanks(f) && fscanf(f, "%d", &finger->height) == 1 && skip_blanks(f) && fscanf(f, "%d", &maxval) == 1 &&
        maxval > 0 && maxval < 256 && fgetc(f) != EOF && finger->width > 0 && finger->height > 0) {
        size_t size = (size_t)finger->width * finger->height;
        finger->pixels = malloc(size);
        if (fread(finger->pixels, 1, size, f) == size) { fclose(f); return finger; }
        free(finger->pixels);
    }
    fclose(f);
    free(finger);
    return NULL;
}

void ftrScanCloseDevice(void *handle) {
    Finger *finger = handle;
    if (finger) { free(finger->pixels); free(finger); }
}

int ftrScanIsFingerPresent(void *handle, void *frame_parameters) {
    (void)frame_parameters;
    return handle != NULL;
}

int ftrScanGetImageSize(void *handle, FTRSCAN_IMAGE_SIZE *size) {
    Finger *finger = handle;
    if (!finger) return 0;
    size->width = finger->width;
    size->height = finger->height;
    size->size = finger->width * finger->height;
    return 1;
}

int ftrScanGetImage(void *handle, int dose, unsigned char *buffer) {
    Finger *finger = handle;
    int i;
    (void)dose;
    if (!finger) return 0;
    for (i = 0; i < finger->width * finger->height; i++) buffer[i] = (unsigned char)(255 - finger->pixels[i]);
    return 1;
}
