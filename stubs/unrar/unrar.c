/*
 * Stand-in for unrar.dll, the RAR makers' native library that ComprUtils' UnRarInterop calls
 * through DllImport("unrar.dll"). No registry here serves it, so this small library, built as
 * libunrar.so (which Mono loads for that name), holds only the functions that UnRarInterop's
 * callers use and hands the reading of RAR 4 and RAR 5 archives on to libarchive. libarchive does
 * not decrypt RAR: an encrypted entry asks for its password through the callback, then fails with
 * ERAR_BAD_DATA. The structs follow RarFilesExtract.cs field by field, wide characters taking
 * two bytes as on Windows; the header's names are inline arrays that are filled in place.
 */
#include <archive.h>
#include <archive_entry.h>
#include <errno.h>
#include <fcntl.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

#define ERAR_END_ARCHIVE 10
#define ERAR_BAD_DATA 12
#define ERAR_BAD_ARCHIVE 13
#define ERAR_EOPEN 15
#define ERAR_ECREATE 16
#define ERAR_ECLOSE 17

#define RAR_OP_EXTRACT 2
#define UCM_NEEDPASSWORD 2

typedef int (*UNRARCALLBACK)(unsigned int msg, intptr_t UserData, intptr_t P1, int P2);

struct RAROpenArchiveDataEx {
    char *ArcName;
    char *ArcNameW;
    unsigned int OpenMode;
    unsigned int OpenResult;
    char *CmtBuf;
    unsigned int CmtBufSize, CmtSize, CmtState, Flags;
    unsigned int Reserved[6];
};

struct RARHeaderDataEx {
    char ArcName[1024];
    uint16_t ArcNameW[1024];
    char FileName[1024];
    uint16_t FileNameW[1024];
    unsigned int Flags, PackSize, PackSizeHigh, UnpSize, UnpSizeHigh;
    unsigned int HostOS, FileCRC, FileTime, UnpVer, Method, FileAttr;
    char *CmtBuf;
    unsigned int CmtBufSize, CmtSize, CmtState;
    unsigned int Reserved[1024];
};

struct rar_handle {
    struct archive *arc;
    struct archive_entry *entry; /* the entry whose header was read last, or NULL */
    UNRARCALLBACK callback;
    intptr_t user_data;
    char password[128];
};

void *RAROpenArchiveEx(struct RAROpenArchiveDataEx *data)
{
    struct rar_handle *h = calloc(1, sizeof *h);
    h->arc = archive_read_new();
    archive_read_support_format_rar(h->arc);
    archive_read_support_format_rar5(h->arc);
    data->CmtSize = 0;
    data->CmtState = 0;
    if (data->ArcName == NULL || archive_read_open_filename(h->arc, data->ArcName, 64 * 1024) != ARCHIVE_OK) {
        archive_read_free(h->arc);
        free(h);
        data->OpenResult = ERAR_EOPEN;
        return NULL;
    }
    data->OpenResult = 0;
    return h;
}

int RARCloseArchive(struct rar_handle *h)
{
    if (h == NULL)
        return ERAR_ECLOSE;
    archive_read_free(h->arc);
    free(h);
    return 0;
}

int RARReadHeaderEx(struct rar_handle *h, struct RARHeaderDataEx *header)
{
    if (h == NULL)
        return ERAR_BAD_ARCHIVE;
    int r = archive_read_next_header(h->arc, &h->entry);
    if (r == ARCHIVE_EOF) {
        h->entry = NULL;
        return ERAR_END_ARCHIVE;
    }
    if (r < ARCHIVE_WARN) {
        h->entry = NULL;
        return ERAR_BAD_ARCHIVE;
    }
    /* the one field UnRar reads */
    strncpy(header->FileName, archive_entry_pathname(h->entry), sizeof header->FileName - 1);
    header->FileName[sizeof header->FileName - 1] = '\0';
    return 0;
}

/* Makes every folder of path above its last part. */
static void make_parents(char *path)
{
    for (char *p = strchr(path + 1, '/'); p != NULL; p = strchr(p + 1, '/')) {
        *p = '\0';
        mkdir(path, 0755);
        *p = '/';
    }
}

int RARProcessFile(struct rar_handle *h, int operation, char *dest_path, char *dest_name)
{
    if (h == NULL)
        return ERAR_BAD_ARCHIVE;
    struct archive_entry *entry = h->entry;
    h->entry = NULL; /* the next RARReadHeaderEx skips what is left of this entry's data */
    if (entry == NULL)
        return ERAR_END_ARCHIVE;
    if (operation != RAR_OP_EXTRACT)
        return 0;
    if (archive_entry_is_data_encrypted(entry)) {
        if (h->callback != NULL)
            h->callback(UCM_NEEDPASSWORD, h->user_data, (intptr_t)h->password, sizeof h->password);
        return ERAR_BAD_DATA;
    }

    (void)dest_name; /* UnRar always passes NULL: the entry goes under dest_path at its own path */
    const char *name = archive_entry_pathname(entry);
    const char *dir = dest_path != NULL ? dest_path : ".";
    char *path = malloc(strlen(dir) + strlen(name) + 2);
    strcpy(path, dir);
    strcat(path, "/");
    strcat(path, name);
    make_parents(path);

    int result = 0;
    if (archive_entry_filetype(entry) == AE_IFDIR) {
        if (mkdir(path, 0755) != 0 && errno != EEXIST)
            result = ERAR_ECREATE;
    } else {
        int fd = open(path, O_WRONLY | O_CREAT | O_TRUNC, 0644);
        if (fd < 0)
            result = ERAR_ECREATE;
        else {
            if (archive_read_data_into_fd(h->arc, fd) != ARCHIVE_OK)
                result = ERAR_BAD_DATA;
            close(fd);
        }
    }
    free(path);
    return result;
}

int RARSetCallback(struct rar_handle *h, UNRARCALLBACK callback, intptr_t user_data)
{
    if (h == NULL)
        return ERAR_BAD_ARCHIVE;
    h->callback = callback;
    h->user_data = user_data;
    return 0;
}

int RARSetPassword(struct rar_handle *h, const char *password)
{
    if (h == NULL)
        return ERAR_BAD_ARCHIVE;
    strncpy(h->password, password != NULL ? password : "", sizeof h->password - 1);
    return 0;
}
