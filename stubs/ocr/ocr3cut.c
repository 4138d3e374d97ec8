/* Stand-in for the OCR engine's ocr3cut.dll, with only ocornercut.
   Finding and cutting at the corner marks is the engine's and is not rebuilt: the .cim is
   the same image, and form_no and bxy stay as they are. */
typedef struct { short x0, y0, x1, y1; } BASEMARK;

short bmp2grp(const char *bmpfile, const char *grpfile);

int ocornercut(const char *infile, const char *oputfile, short fine, short size,
               short *form_no, short form_type, short debug_dis, BASEMARK *bxy)
{
    return bmp2grp(infile, oputfile);
}
