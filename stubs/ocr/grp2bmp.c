/* Stand-in for the OCR engine's grp2bmp.dll, with only bmp2grp.
   The stand-in's .grp is a plain copy of the BMP. */
#include <stdio.h>

short bmp2grp(const char *bmpfile, const char *grpfile)
{
    FILE *in = fopen(bmpfile, "rb"), *out;
    char buf[65536];
    size_t n;
    if (!in) return 1;
    out = fopen(grpfile, "wb");
    if (!out) { fclose(in); return 2; }
    while ((n = fread(buf, 1, sizeof buf, in)) > 0) fwrite(buf, 1, n, out);
    fclose(in);
    return fclose(out) ? 3 : 0;
}
