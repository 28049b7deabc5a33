/*
 * Stand-in for the mail client behind Simple MAPI (mapi32.dll), which is not to be had here.
 * It takes MAPISendMail and, instead of opening a compose window, writes the message with its
 * recipients, subject, body and attachments as a MIME mail file (.eml) into the outbox folder:
 * $MAPI_OUTBOX, else $ELVIMEX_SDK_DATA/Outbox. Mono maps the name MAPI32.DLL to this library
 * (libmapi32.so) through the dllmap in 002_TelriVex/src/App.config.
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <unistd.h>
#include <sys/stat.h>

typedef uint32_t ULONG;

typedef struct {
    ULONG ulReserved;
    ULONG ulRecipClass;       /* MAPI_ORIG 0, MAPI_TO 1, MAPI_CC 2, MAPI_BCC 3 */
    char *lpszName;
    char *lpszAddress;
    ULONG ulEIDSize;
    void *lpEntryID;
} MapiRecipDesc;

typedef struct {
    ULONG ulReserved;
    ULONG flFlags;
    ULONG nPosition;
    char *lpszPathName;
    char *lpszFileName;
    void *lpFileType;
} MapiFileDesc;

typedef struct {
    ULONG ulReserved;
    char *lpszSubject;
    char *lpszNoteText;
    char *lpszMessageType;
    char *lpszDateReceived;
    char *lpszConversationID;
    ULONG flFlags;
    MapiRecipDesc *lpOriginator;
    ULONG nRecipCount;
    MapiRecipDesc *lpRecips;
    ULONG nFileCount;
    MapiFileDesc *lpFiles;
} MapiMessage;

#define SUCCESS_SUCCESS 0
#define MAPI_E_FAILURE 2
#define MAPI_E_ATTACHMENT_NOT_FOUND 11

static const char *BOUNDARY = "=_mapi_outbox_part";

/* "SMTP:a@b" -> "a@b"; falls back to the display name. */
static const char *recip_address(const MapiRecipDesc *r)
{
    const char *a = r->lpszAddress && *r->lpszAddress ? r->lpszAddress : r->lpszName;
    if (a && strncasecmp(a, "SMTP:", 5) == 0) a += 5;
    return a ? a : "";
}

/* A Windows path (backslashes) names the same file here with slashes. */
static FILE *open_attachment(const char *path)
{
    FILE *f = fopen(path, "rb");
    if (!f) {
        char *p = strdup(path);
        for (char *c = p; *c; c++) if (*c == '\\') *c = '/';
        f = fopen(p, "rb");
        free(p);
    }
    return f;
}

static const char *base_name(const char *path)
{
    const char *b = path;
    for (const char *c = path; *c; c++) if (*c == '/' || *c == '\\') b = c + 1;
    return b;
}

static void write_base64(FILE *out, FILE *in)
{
    static const char t[] = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/";
    unsigned char b[3];
    size_t n;
    int col = 0;
    while ((n = fread(b, 1, 3, in)) > 0) {
        if (n < 3) memset(b + n, 0, 3 - n);
        char q[4] = { t[b[0] >> 2], t[((b[0] & 3) << 4) | (b[1] >> 4)],
                      n > 1 ? t[((b[1] & 15) << 2) | (b[2] >> 6)] : '=', n > 2 ? t[b[2] & 63] : '=' };
        fwrite(q, 1, 4, out);
        if ((col += 4) == 76) { fputs("\r\n", out); col = 0; }
    }
    if (col) fputs("\r\n", out);
}

static void write_header_list(FILE *out, const char *name, const MapiMessage *m, ULONG cls)
{
    int first = 1;
    for (ULONG i = 0; i < m->nRecipCount; i++) {
        if (m->lpRecips[i].ulRecipClass != cls) continue;
        if (first) fprintf(out, "%s: ", name);
        else fputs(", ", out);
        fputs(recip_address(&m->lpRecips[i]), out);
        first = 0;
    }
    if (!first) fputs("\r\n", out);
}

uint32_t MAPISendMail(uintptr_t session, uintptr_t uiParam, MapiMessage *m, uint32_t flags, uint32_t reserved)
{
    char dir[4096], path[4200], tmp[4300];
    const char *outbox = getenv("MAPI_OUTBOX");
    const char *data = getenv("ELVIMEX_SDK_DATA");
    (void)session; (void)uiParam; (void)flags; (void)reserved;

    if (outbox && *outbox) snprintf(dir, sizeof dir, "%s", outbox);
    else if (data && *data) snprintf(dir, sizeof dir, "%s/Outbox", data);
    else return MAPI_E_FAILURE;
    mkdir(dir, 0777);

    for (ULONG i = 0; i < m->nFileCount; i++) {
        FILE *f = open_attachment(m->lpFiles[i].lpszPathName);
        if (!f) return MAPI_E_ATTACHMENT_NOT_FOUND;
        fclose(f);
    }

    static unsigned counter;
    time_t now = time(NULL);
    struct tm tmv;
    char stamp[32], date[64];
    localtime_r(&now, &tmv);
    strftime(stamp, sizeof stamp, "%Y%m%d-%H%M%S", &tmv);
    strftime(date, sizeof date, "%a, %d %b %Y %H:%M:%S %z", &tmv);
    snprintf(path, sizeof path, "%s/mail-%s-%d-%u.eml", dir, stamp, (int)getpid(), counter++);
    snprintf(tmp, sizeof tmp, "%s.part", path);

    FILE *out = fopen(tmp, "wb");
    if (!out) return MAPI_E_FAILURE;
    if (m->lpOriginator) fprintf(out, "From: %s\r\n", recip_address(m->lpOriginator));
    write_header_list(out, "To", m, 1);
    write_header_list(out, "Cc", m, 2);
    write_header_list(out, "Bcc", m, 3);
    fprintf(out, "Subject: %s\r\n", m->lpszSubject ? m->lpszSubject : "");
    fprintf(out, "Date: %s\r\nMIME-Version: 1.0\r\n", date);
    fprintf(out, "Content-Type: multipart/mixed; boundary=\"%s\"\r\n\r\n", BOUNDARY);
    fprintf(out, "--%s\r\nContent-Type: text/plain; charset=utf-8\r\nContent-Transfer-Encoding: 8bit\r\n\r\n%s\r\n",
            BOUNDARY, m->lpszNoteText ? m->lpszNoteText : "");
    for (ULONG i = 0; i < m->nFileCount; i++) {
        const MapiFileDesc *fd = &m->lpFiles[i];
        const char *name = fd->lpszFileName && *fd->lpszFileName ? fd->lpszFileName : base_name(fd->lpszPathName);
        FILE *in = open_attachment(fd->lpszPathName);
        fprintf(out, "--%s\r\nContent-Type: application/octet-stream; name=\"%s\"\r\n"
                     "Content-Disposition: attachment; filename=\"%s\"\r\nContent-Transfer-Encoding: base64\r\n\r\n",
                BOUNDARY, name, name);
        write_base64(out, in);
        fclose(in);
    }
    fprintf(out, "--%s--\r\n", BOUNDARY);
    if (fclose(out) != 0 || rename(tmp, path) != 0) return MAPI_E_FAILURE;
    return SUCCESS_SUCCESS;
}
