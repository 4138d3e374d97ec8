/* Stand-in for the OCR engine's fmrecw.dll, with only recmain.
   Reads the [ENTRY] rows of ocrNNN.prm in the working folder, recognises each range of a row
   whose mode is below 64 with Tesseract as one text line (digits only for modes 1 and 50),
   and writes <cimname less its extension>.txt: the form number in two characters, then each
   field cut or padded with spaces to its width mw. */
#include <stdio.h>
#include <string.h>
#include <tesseract/capi.h>
#include <leptonica/allheaders.h>

/* Appends text to line, cut or padded with spaces to width characters (UTF-8). */
static void put_field(char *line, const char *text, int width)
{
    char *p = line + strlen(line);
    int chars = 0;
    for (; *text && *text != '\n'; text++) {
        if ((*text & 0xC0) != 0x80 && chars++ == width) break;
        *p++ = *text;
    }
    for (; chars < width; chars++) *p++ = ' ';
    *p = '\0';
}

short recmain(int hwnd, const char *cimname, short formno, short page, short debug_mode)
{
    char prm[32], row[1024], line[8192], txt[1024];
    int in_entry = 0, dx0, dy0, dx1, dy1, mw, mode;
    FILE *f, *out;
    PIX *pix;
    TessBaseAPI *api;
    char *text, *dot;

    snprintf(prm, sizeof prm, "ocr%03d.prm", formno);
    if (!(f = fopen(prm, "r"))) return 1;
    if (!(pix = pixRead(cimname))) { fclose(f); return 2; }
    api = TessBaseAPICreate();
    if (TessBaseAPIInit3(api, NULL, "eng") != 0) { fclose(f); pixDestroy(&pix); return 3; }
    TessBaseAPISetPageSegMode(api, PSM_SINGLE_LINE);
    TessBaseAPISetImage2(api, pix);
    TessBaseAPISetSourceResolution(api, 300);

    snprintf(line, sizeof line, "%02d", formno);
    while (fgets(row, sizeof row, f)) {
        if (row[0] == '#') continue;
        if (strstr(row, "[/ENTRY]")) break;
        if (strstr(row, "[ENTRY]")) { in_entry = 1; continue; }
        if (!in_entry || sscanf(row, "%*s %*s %*s %*s %*s %*s %*s %d %d %d %d %d %*s %d",
                                &dx0, &dy0, &dx1, &dy1, &mw, &mode) != 6 || mode >= 64)
            continue;
        TessBaseAPISetVariable(api, "tessedit_char_whitelist",
                               mode == 1 || mode == 50 ? "0123456789" : "");
        TessBaseAPISetRectangle(api, dx0, dy0, dx1 - dx0, dy1 - dy0);
        text = TessBaseAPIGetUTF8Text(api);
        put_field(line, text ? text : "", mw);
        TessDeleteText(text);
    }
    fclose(f);
    TessBaseAPIDelete(api);
    pixDestroy(&pix);

    snprintf(txt, sizeof txt, "%s", cimname);
    dot = strrchr(txt, '.');
    if (dot && !strchr(dot, '/')) *dot = '\0';
    strncat(txt, ".txt", sizeof txt - strlen(txt) - 1);
    if (!(out = fopen(txt, "w"))) return 4;
    fprintf(out, "%s\n", line);
    return fclose(out) ? 4 : 0;
}
