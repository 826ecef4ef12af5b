/* Stand-in for winspool.drv, the Windows print spooler: the paper-form calls that Printer_Format
   makes (OpenPrinterA, ClosePrinter, GetFormA, AddFormA, DeleteFormA). As on a print server, the
   forms are kept for all printers together, in the file winspool-forms.txt beside this library:
   one line per form, "name<TAB>width<TAB>height" in thousandths of a millimetre. As on Windows,
   where a form is one of each printer's paper sizes, a form added or deleted is also added to or
   taken from the page sizes of each CUPS printer (its PPD), where Mono's PaperSizes finds them. */
#define _GNU_SOURCE
#include <ctype.h>
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef struct { int Flags; char *pName; int cx, cy, left, top, right, bottom; } FORM_INFO_1A;
typedef struct { char name[256]; } PRINTER;
typedef struct { char *name, *instance; int is_default, num_options; void *options; } CUPS_DEST;

static void formsfile(char *path, size_t n)
{
    Dl_info info;
    char *slash;
    path[0] = 0;
    if (dladdr((void *)formsfile, &info) && info.dli_fname) snprintf(path, n, "%s", info.dli_fname);
    slash = strrchr(path, '/');
    if (slash) slash[1] = 0; else path[0] = 0;
    strncat(path, "winspool-forms.txt", n - strlen(path) - 1);
}

/* Finds name in the file; fills cx, cy when found. */
static int findform(const char *name, int *cx, int *cy)
{
    char path[4096], line[512], fname[256];
    int w, h, found = 0;
    FILE *f;
    formsfile(path, sizeof path);
    if (!(f = fopen(path, "r"))) return 0;
    while (!found && fgets(line, sizeof line, f))
        if (sscanf(line, "%255[^\t]\t%d\t%d", fname, &w, &h) == 3 && strcmp(fname, name) == 0) {
            if (cx) *cx = w;
            if (cy) *cy = h;
            found = 1;
        }
    fclose(f);
    return found;
}

/* Copies the PPD file ppd of CUPS printer printer without the lines of the page size key and, when
   add is set, with them for a page of w by h points, and installs the copy with lpadmin. A PPD that
   has the size already when adding is left as it is; one that gets a name beyond ASCII (UTF-8 from
   the program) has its texts read as UTF-8. */
static void ppdform(const char *printer, const char *ppd, const char *key, const char *text, int add,
                    double w, double h)
{
    static const char *kinds[] = { "*PageSize ", "*PageRegion ", "*ImageableArea ", "*PaperDimension " };
    char out[4200], line[1024], cmd[8600];
    size_t n = strlen(key);
    int i, had = 0, wide = 0;
    FILE *f, *t;
    for (i = 0; text[i]; i++)
        if ((unsigned char)text[i] >= 0x80) wide = 1;
    snprintf(out, sizeof out, "%s.form", ppd);
    if (!(f = fopen(ppd, "r"))) return;
    if (!(t = fopen(out, "w"))) { fclose(f); return; }
    while (fgets(line, sizeof line, f)) {
        for (i = 0; i < 4; i++)
            if (strncmp(line, kinds[i], strlen(kinds[i])) == 0 && strncmp(line + strlen(kinds[i]), key, n) == 0
                && strchr("/:", line[strlen(kinds[i]) + n])) break;
        if (i < 4) { had = 1; continue; }
        if (add && wide && strncmp(line, "*LanguageEncoding:", 18) == 0) strcpy(line, "*LanguageEncoding: UTF-8\n");
        if (add && strncmp(line, "*CloseUI: *PageSize", 19) == 0)
            fprintf(t, "*PageSize %s/%s: \"<</PageSize[%.2f %.2f]/ImagingBBox null>>setpagedevice\"\n", key, text, w, h);
        if (add && strncmp(line, "*CloseUI: *PageRegion", 21) == 0)
            fprintf(t, "*PageRegion %s/%s: \"<</PageSize[%.2f %.2f]/ImagingBBox null>>setpagedevice\"\n", key, text, w, h);
        fputs(line, t);
        if (add && strncmp(line, "*DefaultImageableArea:", 22) == 0)
            fprintf(t, "*ImageableArea %s/%s: \"0 0 %.2f %.2f\"\n", key, text, w, h);
        if (add && strncmp(line, "*DefaultPaperDimension:", 23) == 0)
            fprintf(t, "*PaperDimension %s/%s: \"%.2f %.2f\"\n", key, text, w, h);
    }
    fclose(f);
    if (fclose(t) == 0 && had != add) {
        snprintf(cmd, sizeof cmd, "lpadmin -p '%s' -P '%s'", printer, out);
        if (system(cmd) != 0) fprintf(stderr, "winspool: %s failed\n", cmd);
    }
    remove(out);
}

/* Puts form name (cx by cy thousandths of a millimetre) in the PPD of each CUPS printer that has
   one, or takes it out (add 0). The PPD keyword is the name with each byte that a keyword cannot
   hold in hex; the name itself is the text that the paper list shows. Without libcups nothing is
   done. */
static void ppdforms(const char *name, int add, int cx, int cy)
{
    void *cups = dlopen("libcups.so.2", RTLD_LAZY);
    int (*getdests)(CUPS_DEST **);
    void (*freedests)(int, CUPS_DEST *);
    const char *(*getppd)(const char *);
    CUPS_DEST *dests;
    char key[41], text[81], ppd[4096];
    const char *file;
    int i, k, n;
    if (!cups) return;
    getdests = (int (*)(CUPS_DEST **))dlsym(cups, "cupsGetDests");
    freedests = (void (*)(int, CUPS_DEST *))dlsym(cups, "cupsFreeDests");
    getppd = (const char *(*)(const char *))dlsym(cups, "cupsGetPPD");
    for (i = 0, k = 0; name[i] && k < 38; i++)
        if (isalnum((unsigned char)name[i]) || strchr("._-", name[i])) key[k++] = name[i];
        else k += sprintf(key + k, "%02X", (unsigned char)name[i]);
    key[k] = 0;
    snprintf(text, sizeof text, "%s", name);
    for (i = 0; text[i]; i++)
        if (strchr(":\"", text[i])) text[i] = '_';
    n = getdests(&dests);
    for (i = 0; i < n; i++)
        if (!dests[i].instance && (file = getppd(dests[i].name))) {
            snprintf(ppd, sizeof ppd, "%s", file);
            ppdform(dests[i].name, ppd, key, text, add, cx * 72 / 25400.0, cy * 72 / 25400.0);
            remove(ppd);
        }
    freedests(n, dests);
    dlclose(cups);
}

int OpenPrinterA(const char *name, void **handle, void *defaults)
{
    PRINTER *p;
    (void)defaults;
    if (!name || !*name || !handle) return 0;
    p = calloc(1, sizeof *p);
    snprintf(p->name, sizeof p->name, "%s", name);
    *handle = p;
    return 1;
}

int ClosePrinter(void *handle)
{
    free(handle);
    return handle != NULL;
}

int GetFormA(void *handle, const char *name, int level, unsigned char *buf, int cb, int *needed)
{
    int cx, cy, need;
    FORM_INFO_1A *fi = (FORM_INFO_1A *)buf;
    if (!handle || !name || level != 1 || !findform(name, &cx, &cy)) {
        if (needed) *needed = 0;
        return 0;
    }
    need = (int)(sizeof(FORM_INFO_1A) + strlen(name) + 1);
    if (needed) *needed = need;
    if (!buf || cb < need) return 0;
    memset(fi, 0, sizeof *fi);
    fi->pName = (char *)(buf + sizeof(FORM_INFO_1A));
    strcpy(fi->pName, name);
    fi->cx = fi->right = cx;
    fi->cy = fi->bottom = cy;
    return 1;
}

int AddFormA(void *handle, int level, const FORM_INFO_1A *form)
{
    char path[4096];
    FILE *f;
    if (!handle || level != 1 || !form || !form->pName || !*form->pName
        || strpbrk(form->pName, "\t\r\n") || form->cx <= 0 || form->cy <= 0 || findform(form->pName, NULL, NULL))
        return 0;
    formsfile(path, sizeof path);
    if (!(f = fopen(path, "a"))) return 0;
    fprintf(f, "%s\t%d\t%d\n", form->pName, form->cx, form->cy);
    if (fclose(f) != 0) return 0;
    ppdforms(form->pName, 1, form->cx, form->cy);
    return 1;
}

int DeleteFormA(void *handle, const char *name)
{
    char path[4096], tmp[4200], line[512], fname[256];
    int w, h, found = 0;
    FILE *f, *t;
    if (!handle || !name || !findform(name, NULL, NULL)) return 0;
    formsfile(path, sizeof path);
    snprintf(tmp, sizeof tmp, "%s.tmp", path);
    if (!(f = fopen(path, "r"))) return 0;
    if (!(t = fopen(tmp, "w"))) { fclose(f); return 0; }
    while (fgets(line, sizeof line, f))
        if (sscanf(line, "%255[^\t]\t%d\t%d", fname, &w, &h) == 3 && strcmp(fname, name) == 0) found = 1;
        else fputs(line, t);
    fclose(f);
    if (fclose(t) != 0 || rename(tmp, path) != 0) return 0;
    if (found) ppdforms(name, 0, 0, 0);
    return found;
}
