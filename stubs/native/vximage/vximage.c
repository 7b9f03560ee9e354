/* Stand-in for vximage.dll, the native image library of 021 BeldeNix (VxImageOperations.vb).
 * Built into libvximage.so. "RGB" is packed R,G,B bytes, top-down rows without padding; every
 * destination buffer is allocated by the caller. JPEG work goes to libjpeg.
 * Functions returning a status give 0 on success and -1 on failure; encoders return the number
 * of bytes written, 0 when the JPEG does not fit the caller's buffer of 3*W*H+2048 bytes, W and H
 * rounded up to whole 16-pixel blocks (JpegBufferSize). */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <setjmp.h>
#include <jpeglib.h>

#define BAD(p, w, h) (!(p) || (w) <= 0 || (h) <= 0)

struct jerr { struct jpeg_error_mgr mgr; jmp_buf jump; };

static void on_error(j_common_ptr c) { longjmp(((struct jerr *)c->err)->jump, 1); }
static void no_output(j_common_ptr c) { (void)c; }

static uint8_t clamp(double v) { return v < 0 ? 0 : v > 255 ? 255 : (uint8_t)(v + 0.5); }

/* Encodes w*h pixels of n components (1 = gray, 3 = RGB) into dst; bytes written, 0 = no room. */
static int encode(const uint8_t *src, int w, int h, int n, int quality, uint8_t *dst)
{
    struct jpeg_compress_struct c;
    struct jerr err;
    unsigned char *out = NULL;
    unsigned long size = 0;
    int result = 0;
    if (BAD(src, w, h) || !dst) return 0;
    c.err = jpeg_std_error(&err.mgr);
    err.mgr.error_exit = on_error;
    err.mgr.output_message = no_output;
    if (setjmp(err.jump)) {
        jpeg_destroy_compress(&c);
        free(out);
        return 0;
    }
    jpeg_create_compress(&c);
    jpeg_mem_dest(&c, &out, &size);
    c.image_width = w;
    c.image_height = h;
    c.input_components = n;
    c.in_color_space = n == 1 ? JCS_GRAYSCALE : JCS_RGB;
    jpeg_set_defaults(&c);
    jpeg_set_quality(&c, quality, TRUE);
    jpeg_start_compress(&c, TRUE);
    while (c.next_scanline < c.image_height) {
        JSAMPROW row = (JSAMPROW)(src + (size_t)c.next_scanline * w * n);
        jpeg_write_scanlines(&c, &row, 1);
    }
    jpeg_finish_compress(&c);
    jpeg_destroy_compress(&c);
    if (size <= 3UL * ((w + 15) / 16 * 16) * ((h + 15) / 16 * 16) + 2048) {
        memcpy(dst, out, size);
        result = (int)size;
    }
    free(out);
    return result;
}

/* Decodes a JPEG of exactly w x h pixels into n components (1 = gray, 3 = RGB); -1 on failure. */
static int decode(const uint8_t *jpeg, unsigned long len, int w, int h, int n, uint8_t *dst)
{
    struct jpeg_decompress_struct d;
    struct jerr err;
    if (BAD(jpeg, w, h) || !dst) return -1;
    d.err = jpeg_std_error(&err.mgr);
    err.mgr.error_exit = on_error;
    err.mgr.output_message = no_output;
    if (setjmp(err.jump)) {
        jpeg_destroy_decompress(&d);
        return -1;
    }
    jpeg_create_decompress(&d);
    jpeg_mem_src(&d, jpeg, len);
    jpeg_read_header(&d, TRUE);
    if ((int)d.image_width != w || (int)d.image_height != h) {
        jpeg_destroy_decompress(&d);
        return -1;
    }
    d.out_color_space = n == 1 ? JCS_GRAYSCALE : JCS_RGB;
    jpeg_start_decompress(&d);
    while (d.output_scanline < d.output_height) {
        JSAMPROW row = dst + (size_t)d.output_scanline * w * n;
        jpeg_read_scanlines(&d, &row, 1);
    }
    jpeg_finish_decompress(&d);
    jpeg_destroy_decompress(&d);
    return 0;
}

/* Length of a JPEG stream read from its markers up to and including EOI, for callers that pass
 * no length. */
static unsigned long stream_length(const uint8_t *p)
{
    unsigned long i = 2;
    for (;;) {
        uint8_t m;
        while (p[i] == 0xFF) i++;
        m = p[i++];
        if (m == 0xD9) return i;
        if (m == 0x01 || (m >= 0xD0 && m <= 0xD7)) continue;
        i += (p[i] << 8) | p[i + 1];
        if (m == 0xDA)
            while (!(p[i] == 0xFF && p[i + 1] != 0 && (p[i + 1] < 0xD0 || p[i + 1] > 0xD7))) i++;
    }
}

int vtFlipRGBVertically(const uint8_t *src, uint8_t *dst, int w, int h)
{
    int y;
    if (BAD(src, w, h) || !dst) return -1;
    for (y = 0; y < h; y++) memcpy(dst + (size_t)y * 3 * w, src + (size_t)(h - 1 - y) * 3 * w, 3 * w);
    return 0;
}

int vtFlipGray8Vertically(const uint8_t *src, uint8_t *dst, int w, int h)
{
    int y;
    if (BAD(src, w, h) || !dst) return -1;
    for (y = 0; y < h; y++) memcpy(dst + (size_t)y * w, src + (size_t)(h - 1 - y) * w, w);
    return 0;
}

/* Bilinear resampling, pixel centres aligned. */
int vtRGBResize(const uint8_t *src, int sw, int sh, uint8_t *dst, int dw, int dh)
{
    int x, y, k;
    if (BAD(src, sw, sh) || BAD(dst, dw, dh)) return -1;
    for (y = 0; y < dh; y++) {
        double fy = (y + 0.5) * sh / dh - 0.5;
        int y0 = fy < 0 ? 0 : (int)fy, y1 = y0 + 1 < sh ? y0 + 1 : sh - 1;
        double ay = fy < 0 ? 0 : fy - y0;
        for (x = 0; x < dw; x++) {
            double fx = (x + 0.5) * sw / dw - 0.5;
            int x0 = fx < 0 ? 0 : (int)fx, x1 = x0 + 1 < sw ? x0 + 1 : sw - 1;
            double ax = fx < 0 ? 0 : fx - x0;
            for (k = 0; k < 3; k++) {
                double top = src[3 * ((size_t)y0 * sw + x0) + k] * (1 - ax) + src[3 * ((size_t)y0 * sw + x1) + k] * ax;
                double bottom = src[3 * ((size_t)y1 * sw + x0) + k] * (1 - ax) + src[3 * ((size_t)y1 * sw + x1) + k] * ax;
                dst[3 * ((size_t)y * dw + x) + k] = clamp(top * (1 - ay) + bottom * ay);
            }
        }
    }
    return 0;
}

/* Copies the region at (x0, y0); the part outside the source stays as the caller left it. */
int vtCreateImageRegionRGB(const uint8_t *src, int w, int h, int x0, int y0, int rw, int rh, uint8_t *dst)
{
    int y, left, right;
    if (BAD(src, w, h) || BAD(dst, rw, rh)) return -1;
    left = x0 < 0 ? 0 : x0;
    right = x0 + rw > w ? w : x0 + rw;
    for (y = y0 < 0 ? 0 : y0; y < y0 + rh && y < h && left < right; y++)
        memcpy(dst + 3 * ((size_t)(y - y0) * rw + (left - x0)), src + 3 * ((size_t)y * w + left), 3 * (right - left));
    return 0;
}

int vtGetJPEGImageSize(const uint8_t *jpeg, int len, int *w, int *h)
{
    struct jpeg_decompress_struct d;
    struct jerr err;
    if (!jpeg || len <= 0) return -1;
    d.err = jpeg_std_error(&err.mgr);
    err.mgr.error_exit = on_error;
    err.mgr.output_message = no_output;
    if (setjmp(err.jump)) {
        jpeg_destroy_decompress(&d);
        return -1;
    }
    jpeg_create_decompress(&d);
    jpeg_mem_src(&d, jpeg, (unsigned long)len);
    jpeg_read_header(&d, TRUE);
    *w = (int)d.image_width;
    *h = (int)d.image_height;
    jpeg_destroy_decompress(&d);
    return 0;
}

/* ITU-R BT.601 luma. */
int vtRGBto8bpp(const uint8_t *rgb, uint8_t *dst, int w, int h)
{
    size_t i, n = (size_t)w * h;
    if (BAD(rgb, w, h) || !dst) return -1;
    for (i = 0; i < n; i++) dst[i] = (uint8_t)((77 * rgb[3 * i] + 150 * rgb[3 * i + 1] + 29 * rgb[3 * i + 2] + 128) >> 8);
    return 0;
}

int vtRGBtoRed8(const uint8_t *rgb, uint8_t *dst, int w, int h)
{
    size_t i, n = (size_t)w * h;
    if (BAD(rgb, w, h) || !dst) return -1;
    for (i = 0; i < n; i++) dst[i] = rgb[3 * i];
    return 0;
}

int vtConvertRgbToJpeg(const uint8_t *rgb, int w, int h, int quality, uint8_t *dst)
{
    return encode(rgb, w, h, 3, quality, dst);
}

int vtConvertJpegToRgb(const uint8_t *jpeg, int w, int h, uint8_t *dst, int jpeg_len)
{
    return jpeg_len > 0 ? decode(jpeg, (unsigned long)jpeg_len, w, h, 3, dst) : -1;
}

/* YUY2: Y0 U Y1 V for each pair of pixels; full-range BT.601, so U = V = 128 gives gray Y. */
int vtConvertYUY2ToRGB(const uint8_t *yuy2, int w, int h, uint8_t *dst)
{
    size_t i, n = (size_t)w * h;
    if (BAD(yuy2, w, h) || !dst) return -1;
    for (i = 0; i < n; i++) {
        double y = yuy2[2 * i], u = yuy2[4 * (i / 2) + 1] - 128.0, v = yuy2[4 * (i / 2) + 3] - 128.0;
        dst[3 * i] = clamp(y + 1.402 * v);
        dst[3 * i + 1] = clamp(y - 0.344136 * u - 0.714136 * v);
        dst[3 * i + 2] = clamp(y + 1.772 * u);
    }
    return 0;
}

int vtConvertYUY2ToJpeg(const uint8_t *yuy2, int w, int h, int quality, uint8_t *dst)
{
    int size = 0;
    uint8_t *rgb;
    if (BAD(yuy2, w, h)) return 0;
    rgb = malloc(3 * (size_t)w * h);
    if (rgb && vtConvertYUY2ToRGB(yuy2, w, h, rgb) == 0) size = encode(rgb, w, h, 3, quality, dst);
    free(rgb);
    return size;
}

int vtConvertYUY2To8bpp(const uint8_t *yuy2, int w, int h, uint8_t *dst)
{
    size_t i, n = (size_t)w * h;
    if (BAD(yuy2, w, h) || !dst) return -1;
    for (i = 0; i < n; i++) dst[i] = yuy2[2 * i];
    return 0;
}

int vtGrayScaleToRGB(const uint8_t *g, uint8_t *dst, int w, int h)
{
    size_t i, n = (size_t)w * h;
    if (BAD(g, w, h) || !dst) return -1;
    for (i = 0; i < n; i++) dst[3 * i] = dst[3 * i + 1] = dst[3 * i + 2] = g[i];
    return 0;
}

int vtGrayScaleToJPEG(const uint8_t *g, int w, int h, int quality, uint8_t *dst)
{
    return encode(g, w, h, 1, quality, dst);
}

int vtConvertJpegToGrayScale(const uint8_t *jpeg, int w, int h, uint8_t *dst)
{
    return jpeg ? decode(jpeg, stream_length(jpeg), w, h, 1, dst) : -1;
}

int vtConvertJpegToRed8(const uint8_t *jpeg, int w, int h, uint8_t *dst)
{
    int result;
    uint8_t *rgb;
    if (BAD(jpeg, w, h) || !dst) return -1;
    rgb = malloc(3 * (size_t)w * h);
    result = rgb ? decode(jpeg, stream_length(jpeg), w, h, 3, rgb) : -1;
    if (result == 0) vtRGBtoRed8(rgb, dst, w, h);
    free(rgb);
    return result;
}

int vtSwapRedBlueRGB(const uint8_t *rgb, int w, int h, uint8_t *dst)
{
    size_t i, n = (size_t)w * h;
    if (BAD(rgb, w, h) || !dst) return -1;
    for (i = 0; i < n; i++) {
        dst[3 * i] = rgb[3 * i + 2];
        dst[3 * i + 1] = rgb[3 * i + 1];
        dst[3 * i + 2] = rgb[3 * i];
    }
    return 0;
}

/* Windows 24bpp rows: B,G,R, top-down, each row starting at y * stride; returns the bytes. */
int vtConvertRGBtoWinBMP(const uint8_t *rgb, int w, int h, int stride, uint8_t *dst)
{
    int y;
    if (BAD(rgb, w, h) || !dst || stride < 3 * w) return -1;
    for (y = 0; y < h; y++) vtSwapRedBlueRGB(rgb + (size_t)y * 3 * w, w, 1, dst + (size_t)y * stride);
    return stride * h;
}

int vtIsGrayScaleImage(const uint8_t *rgb, int w, int h)
{
    size_t i, n = (size_t)w * h;
    if (BAD(rgb, w, h)) return -1;
    for (i = 0; i < n; i++)
        if (rgb[3 * i] != rgb[3 * i + 1] || rgb[3 * i + 1] != rgb[3 * i + 2]) return 0;
    return 1;
}
