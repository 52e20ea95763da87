/*
 * Stand-in for the native UniPAC library (UniPAC.dll), which cannot be had here. It holds only the
 * four functions that clsPACReader calls. The real PAC code tables are not available either, so
 * each PAC encoding name is decoded with glibc's iconv, using the nearest ISO or multi-byte
 * encoding. Mono finds this library as libUniPAC.so beside the assembly.
 */
#include <iconv.h>
#include <string.h>

static const char *const pac_names[] = {
    "ROMANPAC", "GREEKPAC", "CYRILLICPAC", "THAIPAC", "ARABICPAC",
    "HEBREWPAC", "Big5", "Shift-Jis", "Korean", "GBK"
};
static const char *const iconv_names[] = {
    "ISO-8859-1", "ISO-8859-7", "ISO-8859-5", "TIS-620", "ISO-8859-6",
    "ISO-8859-8", "BIG5", "SHIFT_JIS", "CP949", "GBK"
};
#define ENCODING_COUNT (int)(sizeof pac_names / sizeof pac_names[0])

static int last_handle;

/* Handles hold no resources: transcoders are plain numbers, so closing has nothing to free. */
int UniPACOpen(int *handle)
{
    *handle = ++last_handle;
    return 0;
}

int UniPACClose(int handle)
{
    (void)handle;
    return 0;
}

/* A transcoder is the position of its encoding in the tables above, plus one. */
int UniPACCreateTranscoder(int handle, int *transcoder, const char *encoding_name)
{
    (void)handle;
    for (int i = 0; i < ENCODING_COUNT; i++) {
        if (strcmp(pac_names[i], encoding_name) == 0) {
            *transcoder = i + 1;
            return 0;
        }
    }
    return 1;
}

/*
 * Decodes src_count bytes into UTF-16LE at to_fill, at most max_chars characters. Returns 0 when
 * every byte was decoded; on a byte that cannot be decoded, or when to_fill is full, it stops
 * there and returns 1. char_sizes is not used.
 */
int UniPACTranscodeFrom(int handle, int transcoder, const unsigned char *src, int src_count,
                        unsigned char *to_fill, int max_chars, int *bytes_eaten, int *chars_made,
                        unsigned char *char_sizes)
{
    (void)handle;
    (void)char_sizes;
    *bytes_eaten = 0;
    *chars_made = 0;
    if (transcoder < 1 || transcoder > ENCODING_COUNT)
        return 1;
    iconv_t cd = iconv_open("UTF-16LE", iconv_names[transcoder - 1]);
    if (cd == (iconv_t)-1)
        return 1;
    char *in = (char *)src, *out = (char *)to_fill;
    size_t in_left = (size_t)src_count, out_left = (size_t)max_chars * 2;
    size_t res = iconv(cd, &in, &in_left, &out, &out_left);
    iconv_close(cd);
    *bytes_eaten = src_count - (int)in_left;
    *chars_made = max_chars - (int)(out_left / 2);
    return res == (size_t)-1 ? 1 : 0;
}
