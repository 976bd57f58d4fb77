/* Stand-in for the native card renderers that mdPrint and clsDllAuto import (quarinor.dll,
 * foropentype.dll, UtfToPdf.DLL, DllAuto.dll, DllAuto_u.dll), which can't be had here.
 * It draws nothing: UtfFileToPdf writes a blank one-page card-size PDF at the path asked for and
 * returns 1; DllAutoMain4 and AutoSetFilePath return 0; the settings calls do nothing.
 * start.sh builds it into src/bin/librenderer.so and maps the DLL names to it (BizCardWEB.dll.config). */
#include <stdio.h>
#include <string.h>

static const char blank_pdf[] =
    "%PDF-1.4\n1 0 obj\n<< /Type /Catalog /Pages 2 0 R >>\nendobj\n"
    "2 0 obj\n<< /Type /Pages /Kids [3 0 R] /Count 1 >>\nendobj\n"
    "3 0 obj\n<< /Type /Page /Parent 2 0 R /MediaBox [0 0 258 156] >>\nendobj\n"
    "xref\n0 4\n0000000000 65535 f \n0000000009 00000 n \n0000000058 00000 n \n0000000115 00000 n \n"
    "trailer\n<< /Size 4 /Root 1 0 R >>\nstartxref\n186\n%%EOF\n";

int UtfFileToPdf(int hdc, char *out_file, char *utf_file, char *font_table, int res)
{
    char path[4096];
    size_t i;
    FILE *f;
    strncpy(path, out_file, sizeof path - 1);
    path[sizeof path - 1] = 0;
    for (i = 0; path[i]; i++)
        if (path[i] == '\\') path[i] = '/';   /* the code writes Windows paths */
    f = fopen(path, "wb");
    if (!f) return 0;
    fwrite(blank_pdf, 1, sizeof blank_pdf - 1, f);
    fclose(f);
    return 1;
}

int AutoSetFilePath(char *def_header, char *tmb_path, char *utf, char *pitch, char *log, char *jidori) { return 0; }
int DllAutoMain4(char *def_file, char *txt_file, char *pstr, int type, int hdc, char *home, char *ftbl) { return 0; }
void SetTableVersion(long long version) { }
void SetPrinterPreviewMode(long long mode) { }
