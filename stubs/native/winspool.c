/* Stand-in for winspool.drv, the Windows print spooler: the paper-form calls that Printer_Format
   makes (OpenPrinterA, ClosePrinter, GetFormA, AddFormA, DeleteFormA). As on a print server, the
   forms are kept for all printers together, in the file winspool-forms.txt beside this library:
   one line per form, "name<TAB>width<TAB>height" in thousandths of a millimetre. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef struct { int Flags; char *pName; int cx, cy, left, top, right, bottom; } FORM_INFO_1A;
typedef struct { char name[256]; } PRINTER;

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
    return fclose(f) == 0;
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
    return found;
}
