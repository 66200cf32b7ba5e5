/* Stand-in for ocrdll.dll, the native OCR engine that VB Demo and SimpleOCR call through the
 * Declare statements of SimpleOCX/src/ocrdll.vb. That Windows DLL can't be had here, so this
 * small library, libocrdll.so, exports the same functions and hands the work on: Leptonica for
 * images, Tesseract for recognition, xclip for the clipboard. Handles are small numbers that index
 * the tables below; 0 means none. SetLicenseCode is a licence check that always refuses.
 * The scanner is a stand-in for a TWAIN device: its page is the image file named by the
 * environment variable OCRDLL_SCANNER_PAGE.
 * Output goes through the handlers in every output mode: there is no Windows edit control to write
 * into and no rich text here. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <glob.h>
#include <leptonica/allheaders.h>
#include <tesseract/capi.h>

typedef void (*OutputHandler)(int infotype, int param);
typedef void (*CharHandler)(int character, int confidence, int left, int top, int width, int height);
typedef int (*ProgressHandler)(int percent);

typedef struct { void **p; int n; } Table;
typedef struct { int *img; int n; } Set;
static Table imgs, sets, dibs;

static int put(Table *t, void *v) {
    int i;
    if (!v) return 0;
    for (i = 1; i < t->n; i++)
        if (!t->p[i]) { t->p[i] = v; return i; }
    t->p = realloc(t->p, (t->n ? t->n * 2 : 16) * sizeof(void *));
    memset(t->p + t->n, 0, (t->n ? t->n : 16) * sizeof(void *));
    t->n = t->n ? t->n * 2 : 16;
    return put(t, v);
}
static void *get(Table *t, int h) { return h > 0 && h < t->n ? t->p[h] : NULL; }
#define PIXOF(h) ((PIX *)get(&imgs, h))
#define SETOF(h) ((Set *)get(&sets, h))

/* Takes p and gives back a black and white copy with the same resolution. */
static PIX *bw(PIX *p) {
    PIX *b;
    if (!p) return NULL;
    b = pixGetDepth(p) == 1 && !pixGetColormap(p) ? pixCopy(NULL, p) : pixConvertTo1(p, 128);
    if (b) pixCopyResolution(b, p);
    pixDestroy(&p);
    return b;
}
/* Puts p under the handle h in place of its image; 0 on success. */
static int replace(int h, PIX *p) {
    if (!PIXOF(h) || !p) { pixDestroy(&p); return 1; }
    pixDestroy((PIX **)&imgs.p[h]);
    imgs.p[h] = p;
    return 0;
}

int SetLicenseCode(const char *code) { (void)code; return 1; }

/* Images and image sets */
int LoadImg(const char *file) { return put(&imgs, bw(pixRead(file))); }
void FreeImg(int img) { if (PIXOF(img)) pixDestroy((PIX **)&imgs.p[img]); }
int CreateMultipleImg(void) { return put(&sets, calloc(1, sizeof(Set))); }
int InsertImage(int set, int index, int img) {
    Set *s = SETOF(set);
    if (!s || !PIXOF(img) || index < 0 || index > s->n) return -1;
    s->img = realloc(s->img, (s->n + 1) * sizeof(int));
    memmove(s->img + index + 1, s->img + index, (s->n - index) * sizeof(int));
    s->img[index] = img;
    s->n++;
    return index;
}
int AddImage(int set, int img) { return SETOF(set) ? InsertImage(set, SETOF(set)->n, img) : -1; }
int ReplaceImage(int set, int index, int img) {
    Set *s = SETOF(set);
    if (!s || !PIXOF(img) || index < 0 || index >= s->n) return -1;
    if (s->img[index] != img) FreeImg(s->img[index]);
    s->img[index] = img;
    return index;
}
int GetNbImages(int set) { return SETOF(set) ? SETOF(set)->n : 0; }
int GetImage(int set, int index) {
    Set *s = SETOF(set);
    return s && index >= 0 && index < s->n ? s->img[index] : 0;
}
void DelImage(int set, int index) {
    Set *s = SETOF(set);
    if (!s || index < 0 || index >= s->n) return;
    FreeImg(s->img[index]);
    memmove(s->img + index, s->img + index + 1, (s->n - index - 1) * sizeof(int));
    s->n--;
}
void FreeMultipleImg(int set) {
    Set *s = SETOF(set);
    if (!s) return;
    while (s->n) DelImage(set, s->n - 1);
    free(s->img);
    free(s);
    sets.p[set] = NULL;
}
int LoadMultipleImg(const char *file) {
    l_int32 format = IFF_UNKNOWN, i;
    PIXA *pa;
    int set;
    if (findFileFormat(file, &format) || format == IFF_UNKNOWN) return 0;
    if (L_FORMAT_IS_TIFF(format)) {
        if (!(pa = pixaReadMultipageTiff(file))) return 0;
    } else {
        pa = pixaCreate(1);
        pixaAddPix(pa, pixRead(file), L_INSERT);
    }
    set = pixaGetCount(pa) ? CreateMultipleImg() : 0;
    for (i = 0; set && i < pixaGetCount(pa); i++)
        AddImage(set, put(&imgs, bw(pixaGetPix(pa, i, L_COPY))));
    pixaDestroy(&pa);
    return set;
}
int SaveImg(const char *file, int img) {
    return PIXOF(img) ? pixWriteImpliedFormat(file, PIXOF(img), 0, 0) != 0 : 1;
}
void SaveMultipleImg(const char *file, int set) {
    int i;
    for (i = 0; i < GetNbImages(set); i++)
        pixWriteTiff(file, PIXOF(GetImage(set, i)), IFF_TIFF_G4, i ? "a" : "w");
}
void GetImgSize(int img, int *w, int *h) {
    PIX *p = PIXOF(img);
    *w = p ? pixGetWidth(p) : 0;
    *h = p ? pixGetHeight(p) : 0;
}
void GetImgRes(int img, int *x, int *y) {
    PIX *p = PIXOF(img);
    *x = p ? pixGetXRes(p) : 0;
    *y = p ? pixGetYRes(p) : 0;
}

/* Processing */
int DeskewImg(int img) { return replace(img, PIXOF(img) ? pixDeskew(PIXOF(img), 0) : NULL); }
int EraseBlackBordersImg(int img) { return replace(img, PIXOF(img) ? pixRemoveBorderConnComps(PIXOF(img), 8) : NULL); }
int InvertImg(int img) { return PIXOF(img) ? !pixInvert(PIXOF(img), PIXOF(img)) : 1; }
int RotateImg(int img, int angle) {
    PIX *p = PIXOF(img);
    if (!p) return 1;
    angle = ((angle % 360) + 360) % 360;
    return replace(img, angle % 90 ? pixRotate(p, angle * 3.14159265f / 180, L_ROTATE_SAMPLING, L_BRING_IN_WHITE, 0, 0)
                                   : pixRotateOrth(p, angle / 90));
}
int HalfSizeImg(int img) { return replace(img, PIXOF(img) ? bw(pixScale(PIXOF(img), 0.5, 0.5)) : NULL); }
/* A copy of p without the black specks no wider and no higher than size pixels. */
static PIX *despeckled(PIX *p, int size) { return pixSelectBySize(p, size, size, 8, L_SELECT_IF_EITHER, L_SELECT_IF_GT, NULL); }
int DespeckleImg(int img, int noisy) {
    if (!PIXOF(img)) return 1;
    return noisy > 0 ? replace(img, despeckled(PIXOF(img), noisy)) : 0;
}
int FixOrientationImg(int img) {
    return replace(img, PIXOF(img) ? pixOrientCorrect(PIXOF(img), 4.0, 2.0, NULL, NULL, NULL, 0) : NULL);
}
int CountPixelsImg(int img) {
    l_int32 n;
    return PIXOF(img) && !pixCountPixels(PIXOF(img), &n, NULL) ? n : -1;
}
int ExtractImgArea(int img, int x, int y, int w, int h) {
    BOX *box;
    PIX *p;
    if (!PIXOF(img) || w <= 0 || h <= 0) return 0;
    box = boxCreate(x, y, w, h);
    p = pixClipRectangle(PIXOF(img), box, NULL);
    boxDestroy(&box);
    return put(&imgs, p);
}
int ShrinkImg(int img, int nw, int nh) {
    return PIXOF(img) && nw > 0 && nh > 0 ? put(&imgs, bw(pixScaleToSize(PIXOF(img), nw, nh))) : 0;
}
int ResizeImg(int *img, int nw, int nh) {
    return PIXOF(*img) && nw > 0 && nh > 0 ? replace(*img, bw(pixScaleToSize(PIXOF(*img), nw, nh))) : 1;
}

/* DIBs: BITMAPINFOHEADER, palette (0 white, 1 black), rows bottom-up padded to 4 bytes. */
static void le32(unsigned char *b, int v) { b[0] = v; b[1] = v >> 8; b[2] = v >> 16; b[3] = v >> 24; }
static int rd32(const unsigned char *b) { return b[0] | b[1] << 8 | b[2] << 16 | (int)((unsigned)b[3] << 24); }
int GetImgBitmapSize(int img) {
    PIX *p = PIXOF(img);
    return p ? (pixGetWidth(p) + 31) / 32 * 4 * pixGetHeight(p) : 0;
}
int GetImgBitmap(int img) {
    PIX *p = PIXOF(img);
    unsigned char *d;
    int w, h, stride, x, y;
    if (!p) return 0;
    w = pixGetWidth(p); h = pixGetHeight(p); stride = (w + 31) / 32 * 4;
    d = calloc(1, 48 + stride * h);
    le32(d, 40); le32(d + 4, w); le32(d + 8, h);
    d[12] = 1; d[14] = 1;
    le32(d + 20, stride * h);
    le32(d + 24, pixGetXRes(p) * 3937 / 100); le32(d + 28, pixGetYRes(p) * 3937 / 100);
    le32(d + 32, 2);
    memset(d + 40, 255, 3);
    for (y = 0; y < h; y++)
        for (x = 0; x < w; x++)
            if (GET_DATA_BIT(pixGetData(p) + y * pixGetWpl(p), x))
                d[48 + (h - 1 - y) * stride + x / 8] |= 0x80 >> (x % 8);
    return put(&dibs, d);
}
int GetImgBitmapInfo(int img) { return GetImgBitmap(img); }
int DIBToIMG(int hDib) {
    const unsigned char *d = get(&dibs, hDib);
    int w, h, stride, x, y, black;
    PIX *p;
    if (!d || rd32(d + 12) >> 16 != 1) return 0;
    w = rd32(d + 4); h = abs(rd32(d + 8)); stride = (w + 31) / 32 * 4;
    black = d[40] + d[41] + d[42] < d[44] + d[45] + d[46] ? 0 : 1;
    if (!(p = pixCreate(w, h, 1))) return 0;
    pixSetResolution(p, rd32(d + 24) * 100 / 3937, rd32(d + 28) * 100 / 3937);
    for (y = 0; y < h; y++)
        for (x = 0; x < w; x++)
            if ((d[48 + (rd32(d + 8) > 0 ? h - 1 - y : y) * stride + x / 8] >> (7 - x % 8) & 1) == black)
                SET_DATA_BIT(pixGetData(p) + y * pixGetWpl(p), x);
    return put(&imgs, p);
}
int AddDIB(int set, int hDib) {
    int img = SETOF(set) ? DIBToIMG(hDib) : 0;
    return img ? AddImage(set, img) : -1;
}

/* Recognition */
static TessBaseAPI *api;
static OutputHandler outputHandler;
static CharHandler charHandler;
static ProgressHandler progressHandler;
static char limit[256], template[256];
static int outputMode, outputWindow, progressStart, progressEnd, progressLast, cancelled;

static void endApi(void) { TessBaseAPIDelete(api); }

int SetLanguage(int language, const char *dictDir) {
    static const char *names[] = { NULL, "eng", "fra", "nld", "eng" };
    char lang[256] = "", path[1024];
    TessBaseAPI *a;
    FILE *f;
    glob_t found;
    if (language == 5 && dictDir) {
        snprintf(path, sizeof path, "%s/*.traineddata", dictDir);
        if (!glob(path, 0, NULL, &found))
            snprintf(lang, sizeof lang, "%.*s", (int)(strstr(found.gl_pathv[0], ".traineddata") - strrchr(found.gl_pathv[0], '/') - 1),
                     strrchr(found.gl_pathv[0], '/') + 1);
        globfree(&found);
    } else if (language >= 1 && language <= 4) strcpy(lang, names[language]);
    if (!*lang) return 0;
    snprintf(path, sizeof path, "%s/%s.traineddata", dictDir ? dictDir : "", lang);
    a = TessBaseAPICreate();
    if (TessBaseAPIInit3(a, (f = fopen(path, "rb")) ? dictDir : NULL, lang)) {
        if (f) fclose(f);
        TessBaseAPIDelete(a);
        return 0;
    }
    if (f) fclose(f);
    if (api) TessBaseAPIDelete(api);
    else atexit(endApi);
    api = a;
    return 1;
}
void OCRLimitCharsTo(const char *chars) { snprintf(limit, sizeof limit, "%s", chars ? chars : ""); }
void OCRSetTemplate(const char *t) { snprintf(template, sizeof template, "%s", t ? t : ""); }
int OCRSetOutputHandler(OutputHandler h) { outputHandler = h; return 0; }
int OCRSetOutputCharHandler(CharHandler h) { charHandler = h; return 0; }
int OCRSetProgressHandler(ProgressHandler h) { progressHandler = h; return 0; }
void SetOutputMode(int mode) { outputMode = mode; }
void SetOutputWindow(int hWnd) { outputWindow = hWnd; }

static void progress(int percent) {
    int v = progressStart + (progressEnd - progressStart) * percent / 100;
    if (progressHandler && !cancelled && (v != progressLast || percent == 0)) {
        progressLast = v;
        cancelled = progressHandler(v) != 0;
    }
}
static bool onProgress(ETEXT_DESC *m, int l, int r, int t, int b) {
    (void)l; (void)r; (void)t; (void)b;
    if (TessMonitorGetProgress(m) < 100) progress(TessMonitorGetProgress(m));
    return true;
}
static bool onCancel(void *c, int words) { (void)c; (void)words; return cancelled; }
static void out(int infotype, int param) { if (outputHandler) outputHandler(infotype, param); }

/* The characters that both the limit and the template allow; "" where neither limits them. */
static void allowed(char *list) {
    int c, ok;
    char *l = list;
    for (c = 33; c < 127 && (*limit || *template); c++) {
        ok = !*limit || strchr(limit, c);
        if (*template)
            ok = ok && (strchr(template, c) || (strchr(template, '9') && c >= '0' && c <= '9')
                        || (strchr(template, 'A') && ((c | 32) >= 'a' && (c | 32) <= 'z')));
        if (ok) *l++ = c;
    }
    *l = 0;
}

/* Recognises the image: 0 on success, 1 unknown image, 2 no language data, 3 cancelled. */
static int recognise(PIX *p, int psm, int *noisy, int start, int end) {
    char list[128], *text, *s;
    int l, t, r, b, code, before, after;
    TessResultIterator *it;
    TessPageIterator *pit;
    ETEXT_DESC *monitor;
    PIX *speckless;
    if (!p) return 1;
    if (!api && !SetLanguage(1, NULL)) return 2;
    p = pixCopy(NULL, p);
    if (*noisy) {
        pixCountPixels(p, &before, NULL);
        if ((speckless = despeckled(p, 2))) {
            pixDestroy(&p);
            p = speckless;
        }
        pixCountPixels(p, &after, NULL);
        *noisy = after != before;
    }
    allowed(list);
    TessBaseAPISetVariable(api, "tessedit_char_whitelist", list);
    TessBaseAPISetPageSegMode(api, psm);
    TessBaseAPISetImage2(api, p);
    if (!pixGetXRes(p)) TessBaseAPISetSourceResolution(api, 300);
    progressStart = start; progressEnd = end; cancelled = 0;
    progress(0);
    monitor = TessMonitorCreate();
    TessMonitorSetProgressFunc(monitor, onProgress);
    TessMonitorSetCancelFunc(monitor, onCancel);
    TessBaseAPIRecognize(api, monitor);
    TessMonitorDelete(monitor);
    progress(100);
    it = cancelled ? NULL : TessBaseAPIGetIterator(api);
    pit = it ? TessResultIteratorGetPageIterator(it) : NULL;
    while (pit && (text = TessResultIteratorGetUTF8Text(it, RIL_SYMBOL))) {
        if (TessPageIteratorIsAtBeginningOf(pit, RIL_WORD) && !TessPageIteratorIsAtBeginningOf(pit, RIL_TEXTLINE))
            out(0, ' ');
        for (s = text; *s; s++) {
            if ((*s & 0xC0) == 0x80) continue;
            code = (*s & 0x80) == 0 ? *s : (*s & 0xE0) == 0xC0 ? (*s & 0x1F) << 6 | (s[1] & 0x3F) : 256;
            code = code < 256 ? code : '?';
            out(0, code);
            TessPageIteratorBoundingBox(pit, RIL_SYMBOL, &l, &t, &r, &b);
            if (charHandler) charHandler(code, (int)TessResultIteratorConfidence(it, RIL_SYMBOL), l, t, r - l, b - t);
        }
        TessDeleteText(text);
        if (TessPageIteratorIsAtFinalElement(pit, RIL_TEXTLINE, RIL_SYMBOL)) out(7, 0);
        if (TessPageIteratorIsAtFinalElement(pit, RIL_PARA, RIL_SYMBOL)) out(8, 1);
        if (!TessResultIteratorNext(it, RIL_SYMBOL)) break;
    }
    if (it) TessResultIteratorDelete(it);
    TessBaseAPIClear(api);
    pixDestroy(&p);
    return cancelled ? 3 : 0;
}
int OCR(int img, int noisy) { return recognise(PIXOF(img), PSM_AUTO, &noisy, 0, 100); }
int OCROnArea(int img, int noisy) { return recognise(PIXOF(img), PSM_SINGLE_BLOCK, &noisy, 0, 100); }
int OCROnArea2(int img, int *noisy, int start, int end) { return recognise(PIXOF(img), PSM_SINGLE_BLOCK, noisy, start, end); }
int OCRClipboard(int noisy) {
    FILE *f = popen("xclip -selection clipboard -t image/png -o 2>/dev/null", "r");
    unsigned char *data = NULL;
    size_t size = 0, n;
    PIX *p = NULL;
    int result;
    if (!f) return 4;
    do {
        data = realloc(data, size + 65536);
        size += n = fread(data + size, 1, 65536, f);
    } while (n);
    pclose(f);
    p = size ? bw(pixReadMem(data, size)) : NULL;
    free(data);
    result = p ? recognise(p, PSM_AUTO, &noisy, 0, 100) : 4;
    pixDestroy(&p);
    return result;
}

/* Scanner: a stand-in for a TWAIN device. Its page is the file named by OCRDLL_SCANNER_PAGE. */
static int scanAutoBright, scanBrightness, scanResolution, scanMode, scanWindow;

static PIX *scanPage(void) { return getenv("OCRDLL_SCANNER_PAGE") ? pixRead(getenv("OCRDLL_SCANNER_PAGE")) : NULL; }
int ScanAvailable(void) {
    PIX *p = scanPage();
    int available = p != NULL;
    pixDestroy(&p);
    return available;
}
void ScanSelect(int hWnd) { scanWindow = hWnd; }
void ScanShowUI(int mode) { scanMode = mode; }
void ScanAutoBright(int automode) { scanAutoBright = automode; }
void ScanBrightness(int brightness) { scanBrightness = brightness; }
void ScanResolution(int resolution) { scanResolution = resolution; }
int ScanInit(int hWnd) { scanWindow = hWnd; return !ScanAvailable(); }
int ScanImg(void) {
    PIX *p = scanPage(), *g, *b = NULL;
    int threshold = 128 - scanBrightness;
    if (!p) return 0;
    g = pixConvertTo8(p, 0);
    if (scanAutoBright) pixOtsuAdaptiveThreshold(g, pixGetWidth(g), pixGetHeight(g), 0, 0, 0.0, NULL, &b);
    else b = pixThresholdToBinary(g, threshold < 1 ? 1 : threshold > 256 ? 256 : threshold);
    pixDestroy(&g);
    pixDestroy(&p);
    if (b && scanResolution > 0) pixSetResolution(b, scanResolution, scanResolution);
    return put(&imgs, b);
}
int ScanAndAddImage(int set) {
    int img = SETOF(set) ? ScanImg() : 0;
    if (!img) return -1;
    return AddImage(set, img);
}
void ScanEnd(void) { scanMode = scanWindow = 0; }
