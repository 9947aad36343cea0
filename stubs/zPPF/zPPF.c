/*
 * Stand-in for zPPF.dll, the PPF patch library the editor declares as
 * PPF(runType, origFile, modFile, ppfFile, description).
 * runType 1 writes a PPF 3.0 patch of the differences between origFile and modFile;
 * runType 0 applies the patch ppfFile to origFile in place.
 * Both return the number of records, or -1 when a file can't be opened or the patch is not PPF 3.0.
 * Built by the project as libzPPF.so, which Mono loads where the code asks for "zPPF.dll".
 */
#include <stdio.h>
#include <string.h>

#define HEADER_SIZE 60
#define MAX_RECORD 255

static void put_offset(unsigned char *at, unsigned long long offset)
{
    for (int i = 0; i < 8; i++)
        at[i] = (unsigned char)(offset >> (8 * i));
}

/* Writes a record of run bytes, whose offset and data are already in place, and empties it. */
static void write_record(unsigned char *record, int *run, int *records, FILE *ppf)
{
    record[8] = (unsigned char)*run;
    fwrite(record, 1, 9 + *run, ppf);
    (*records)++;
    *run = 0;
}

static int create_patch(const char *origFile, const char *modFile, const char *ppfFile, const char *description)
{
    FILE *orig = fopen(origFile, "rb");
    FILE *mod = fopen(modFile, "rb");
    FILE *ppf = (orig && mod) ? fopen(ppfFile, "wb") : NULL;
    int records = -1;
    if (ppf) {
        unsigned char header[HEADER_SIZE] = "PPF30";
        size_t length = strlen(description);
        header[5] = 2;
        memset(header + 6, ' ', 50);
        memcpy(header + 6, description, length < 50 ? length : 50);
        fwrite(header, 1, HEADER_SIZE, ppf);
        records = 0;
        unsigned char record[9 + MAX_RECORD];
        int run = 0;
        unsigned long long offset = 0;
        for (int m; (m = fgetc(mod)) != EOF; offset++) {
            int o = fgetc(orig);
            if (o != m) {
                if (run == 0)
                    put_offset(record, offset);
                record[9 + run++] = (unsigned char)m;
            }
            if (run > 0 && (o == m || run == MAX_RECORD))
                write_record(record, &run, &records, ppf);
        }
        if (run > 0)
            write_record(record, &run, &records, ppf);
        fclose(ppf);
    }
    if (orig) fclose(orig);
    if (mod) fclose(mod);
    return records;
}

static int apply_patch(const char *file, const char *ppfFile)
{
    FILE *ppf = fopen(ppfFile, "rb");
    FILE *target = ppf ? fopen(file, "r+b") : NULL;
    unsigned char header[HEADER_SIZE];
    int records = -1;
    if (target && fread(header, 1, HEADER_SIZE, ppf) == HEADER_SIZE && memcmp(header, "PPF30", 5) == 0 && header[5] == 2) {
        int undo = header[58] == 1;
        if (header[57] != 0)
            fseek(ppf, 1024, SEEK_CUR);
        records = 0;
        unsigned char record[9 + MAX_RECORD];
        /* The records end where a FILE_ID.DIZ block, "@BEGIN_FILE_ID.DIZ"..., starts. */
        while (fread(record, 1, 9, ppf) == 9 && memcmp(record, "@BEGIN_FILE_ID.DIZ", 9) != 0) {
            unsigned long long offset = 0;
            for (int i = 7; i >= 0; i--)
                offset = (offset << 8) | record[i];
            int length = record[8];
            if (fread(record + 9, 1, length, ppf) != (size_t)length)
                break;
            if (undo)
                fseek(ppf, length, SEEK_CUR);
            fseek(target, (long)offset, SEEK_SET);
            fwrite(record + 9, 1, length, target);
            records++;
        }
    }
    if (target) fclose(target);
    if (ppf) fclose(ppf);
    return records;
}

int PPF(int runType, const char *origFile, const char *modFile, const char *ppfFile, const char *description)
{
    if (runType == 1)
        return create_patch(origFile, modFile, ppfFile, description);
    if (runType == 0)
        return apply_patch(origFile, ppfFile);
    return -1;
}
