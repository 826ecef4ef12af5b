/* Stand-in for lzari.dll (Lzari_dll.UnComdata): LZ77 with adaptive arithmetic coding (LZARI:
 * 4096-byte window, matches of 3 to 60 bytes). A packed block is the unpacked length as 4 bytes
 * little-endian, then the coded bits, most significant bit first.
 * UnComdata(source, length, target, &targetLength) unpacks and returns a pointer to the result,
 * which stays valid until the next call; Comdata packs the same way (for the stand-in host). */
#include <stdlib.h>
#include <string.h>

#define N 4096
#define F 60
#define THRESHOLD 2
#define NIL N
#define M 15
#define Q1 (1UL << M)
#define Q2 (2 * Q1)
#define Q3 (3 * Q1)
#define Q4 (4 * Q1)
#define MAX_CUM (Q1 - 1)
#define N_CHAR (256 - THRESHOLD + F)

static unsigned char text_buf[N + F - 1];
static int match_position, match_length, lson[N + 1], rson[N + 257], dad[N + 1];
static unsigned long low, high, value;
static int shifts;
static int char_to_sym[N_CHAR], sym_to_char[N_CHAR + 1];
static unsigned int sym_freq[N_CHAR + 1], sym_cum[N_CHAR + 1], position_cum[N + 1];

static const unsigned char *in_p;
static int in_len, in_pos;
static unsigned char *out_p;
static int out_len, out_cap;
static unsigned int put_buffer, put_mask, get_buffer, get_mask;
static unsigned char *result;

static void out_byte(int c)
{
    if (out_len == out_cap) {
        out_cap = out_cap ? out_cap * 2 : 4096;
        out_p = realloc(out_p, out_cap);
    }
    out_p[out_len++] = (unsigned char)c;
}

static int in_byte(void) { return in_pos < in_len ? in_p[in_pos++] : 0; }

static void PutBit(int bit)
{
    if (bit) put_buffer |= put_mask;
    if ((put_mask >>= 1) == 0) {
        out_byte(put_buffer);
        put_buffer = 0;
        put_mask = 128;
    }
}

static int GetBit(void)
{
    if ((get_mask >>= 1) == 0) {
        get_buffer = in_byte();
        get_mask = 128;
    }
    return (get_buffer & get_mask) != 0;
}

static void InitTree(void)
{
    int i;
    for (i = N + 1; i <= N + 256; i++) rson[i] = NIL;
    for (i = 0; i < N; i++) dad[i] = NIL;
}

static void InsertNode(int r)
{
    int i, p, cmp, temp;
    unsigned char *key = &text_buf[r];
    cmp = 1;
    p = N + 1 + key[0];
    rson[r] = lson[r] = NIL;
    match_length = 0;
    for (;;) {
        if (cmp >= 0) {
            if (rson[p] != NIL) p = rson[p];
            else { rson[p] = r; dad[r] = p; return; }
        } else {
            if (lson[p] != NIL) p = lson[p];
            else { lson[p] = r; dad[r] = p; return; }
        }
        for (i = 1; i < F; i++)
            if ((cmp = key[i] - text_buf[p + i]) != 0) break;
        if (i > THRESHOLD) {
            if (i > match_length) {
                match_position = (r - p) & (N - 1);
                if ((match_length = i) >= F) break;
            } else if (i == match_length) {
                if ((temp = (r - p) & (N - 1)) < match_position) match_position = temp;
            }
        }
    }
    dad[r] = dad[p]; lson[r] = lson[p]; rson[r] = rson[p];
    dad[lson[p]] = r; dad[rson[p]] = r;
    if (rson[dad[p]] == p) rson[dad[p]] = r; else lson[dad[p]] = r;
    dad[p] = NIL;
}

static void DeleteNode(int p)
{
    int q;
    if (dad[p] == NIL) return;
    if (rson[p] == NIL) q = lson[p];
    else if (lson[p] == NIL) q = rson[p];
    else {
        q = lson[p];
        if (rson[q] != NIL) {
            do { q = rson[q]; } while (rson[q] != NIL);
            rson[dad[q]] = lson[q]; dad[lson[q]] = dad[q];
            lson[q] = lson[p]; dad[lson[p]] = q;
        }
        rson[q] = rson[p]; dad[rson[p]] = q;
    }
    dad[q] = dad[p];
    if (rson[dad[p]] == p) rson[dad[p]] = q; else lson[dad[p]] = q;
    dad[p] = NIL;
}

static void StartModel(void)
{
    int ch, sym, i;
    sym_cum[N_CHAR] = 0;
    for (sym = N_CHAR; sym >= 1; sym--) {
        ch = sym - 1;
        char_to_sym[ch] = sym; sym_to_char[sym] = ch;
        sym_freq[sym] = 1;
        sym_cum[sym - 1] = sym_cum[sym] + sym_freq[sym];
    }
    sym_freq[0] = 0;
    position_cum[N] = 0;
    for (i = N; i >= 1; i--) position_cum[i - 1] = position_cum[i] + 10000 / (i + 200);
    low = 0; high = Q4; value = 0; shifts = 0;
}

static void UpdateModel(int sym)
{
    int i, c, ch_i, ch_sym;
    if (sym_cum[0] >= MAX_CUM) {
        c = 0;
        for (i = N_CHAR; i > 0; i--) {
            sym_cum[i] = c;
            c += (sym_freq[i] = (sym_freq[i] + 1) >> 1);
        }
        sym_cum[0] = c;
    }
    for (i = sym; sym_freq[i] == sym_freq[i - 1]; i--) ;
    if (i < sym) {
        ch_i = sym_to_char[i]; ch_sym = sym_to_char[sym];
        sym_to_char[i] = ch_sym; sym_to_char[sym] = ch_i;
        char_to_sym[ch_i] = sym; char_to_sym[ch_sym] = i;
    }
    sym_freq[i]++;
    while (--i >= 0) sym_cum[i]++;
}

static void Output(int bit)
{
    PutBit(bit);
    for (; shifts > 0; shifts--) PutBit(!bit);
}

static void Narrow(void)
{
    for (;;) {
        if (high <= Q2) Output(0);
        else if (low >= Q2) { Output(1); low -= Q2; high -= Q2; }
        else if (low >= Q1 && high <= Q3) { shifts++; low -= Q1; high -= Q1; }
        else break;
        low += low; high += high;
    }
}

static void EncodeChar(int ch)
{
    int sym = char_to_sym[ch];
    unsigned long range = high - low;
    high = low + (range * sym_cum[sym - 1]) / sym_cum[0];
    low += (range * sym_cum[sym]) / sym_cum[0];
    Narrow();
    UpdateModel(sym);
}

static void EncodePosition(int position)
{
    unsigned long range = high - low;
    high = low + (range * position_cum[position]) / position_cum[0];
    low += (range * position_cum[position + 1]) / position_cum[0];
    Narrow();
}

static void EncodeEnd(void)
{
    int i;
    shifts++;
    Output(low < Q1 ? 0 : 1);
    for (i = 0; i < 7; i++) PutBit(0);
}

static int BinarySearchSym(unsigned int x)
{
    int i = 1, j = N_CHAR, k;
    while (i < j) {
        k = (i + j) / 2;
        if (sym_cum[k] > x) i = k + 1; else j = k;
    }
    return i;
}

static int BinarySearchPos(unsigned int x)
{
    int i = 1, j = N, k;
    while (i < j) {
        k = (i + j) / 2;
        if (position_cum[k] > x) i = k + 1; else j = k;
    }
    return i - 1;
}

static void Widen(void)
{
    for (;;) {
        if (low >= Q2) { value -= Q2; low -= Q2; high -= Q2; }
        else if (low >= Q1 && high <= Q3) { value -= Q1; low -= Q1; high -= Q1; }
        else if (high > Q2) break;
        low += low; high += high;
        value = 2 * value + GetBit();
    }
}

static int DecodeChar(void)
{
    int sym, ch;
    unsigned long range = high - low;
    sym = BinarySearchSym((unsigned int)(((value - low + 1) * sym_cum[0] - 1) / range));
    high = low + (range * sym_cum[sym - 1]) / sym_cum[0];
    low += (range * sym_cum[sym]) / sym_cum[0];
    Widen();
    ch = sym_to_char[sym];
    UpdateModel(sym);
    return ch;
}

static int DecodePosition(void)
{
    int position;
    unsigned long range = high - low;
    position = BinarySearchPos((unsigned int)(((value - low + 1) * position_cum[0] - 1) / range));
    high = low + (range * position_cum[position]) / position_cum[0];
    low += (range * position_cum[position + 1]) / position_cum[0];
    Widen();
    return position;
}

static void Begin(const unsigned char *src, int srclen)
{
    in_p = src; in_len = srclen; in_pos = 0;
    out_p = NULL; out_len = out_cap = 0;
    put_buffer = 0; put_mask = 128; get_buffer = 0; get_mask = 0;
    free(result); result = NULL;
}

static unsigned char *Finish(int *dstlen)
{
    result = out_p ? out_p : malloc(1);
    *dstlen = out_len;
    return result;
}

unsigned char *Comdata(const unsigned char *src, int srclen, unsigned char *dst, int *dstlen)
{
    int i, c, len, r, s, last_match_length;
    (void)dst;
    Begin(src, srclen);
    for (i = 0; i < 4; i++) out_byte((srclen >> (8 * i)) & 0xFF);
    if (srclen > 0) {
        StartModel(); InitTree();
        s = 0; r = N - F;
        for (i = s; i < r; i++) text_buf[i] = ' ';
        for (len = 0; len < F && in_pos < in_len; len++) text_buf[r + len] = in_byte();
        for (i = 1; i <= F; i++) InsertNode(r - i);
        InsertNode(r);
        do {
            if (match_length > len) match_length = len;
            if (match_length <= THRESHOLD) {
                match_length = 1;
                EncodeChar(text_buf[r]);
            } else {
                EncodeChar(255 - THRESHOLD + match_length);
                EncodePosition(match_position - 1);
            }
            last_match_length = match_length;
            for (i = 0; i < last_match_length && in_pos < in_len; i++) {
                c = in_byte();
                DeleteNode(s);
                text_buf[s] = c;
                if (s < F - 1) text_buf[s + N] = c;
                s = (s + 1) & (N - 1);
                r = (r + 1) & (N - 1);
                InsertNode(r);
            }
            while (i++ < last_match_length) {
                DeleteNode(s);
                s = (s + 1) & (N - 1);
                r = (r + 1) & (N - 1);
                if (--len) InsertNode(r);
            }
        } while (len > 0);
        EncodeEnd();
    }
    return Finish(dstlen);
}

unsigned char *UnComdata(const unsigned char *src, int srclen, unsigned char *dst, int *dstlen)
{
    int i, j, k, r, c;
    unsigned long count, textsize = 0;
    (void)dst;
    Begin(src, srclen);
    for (i = 0; i < 4; i++) textsize |= (unsigned long)in_byte() << (8 * i);
    if (textsize > 0) {
        StartModel();
        for (i = 0; i < M + 2; i++) value = 2 * value + GetBit();
        for (i = 0; i < N - F; i++) text_buf[i] = ' ';
        r = N - F;
        for (count = 0; count < textsize;) {
            c = DecodeChar();
            if (c < 256) {
                out_byte(c);
                text_buf[r++] = c; r &= (N - 1); count++;
            } else {
                i = (r - DecodePosition() - 1) & (N - 1);
                j = c - 255 + THRESHOLD;
                for (k = 0; k < j; k++) {
                    c = text_buf[(i + k) & (N - 1)];
                    out_byte(c);
                    text_buf[r++] = c; r &= (N - 1); count++;
                }
            }
        }
    }
    return Finish(dstlen);
}
