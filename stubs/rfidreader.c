/*
 * Stand-in for the RFID reader and its Windows driver, rfid.reader.api.dll, which cannot be had
 * here. Built as a shared library under that same file name beside the managed assembly, it
 * exports the RFID_* functions that Native declares. It is plain: a field of a few Gen2 tags held
 * in memory (reserved bank with the kill and access passwords, EPC, TID, user), answered at once
 * through the event queue; no radio or timing is modelled. An operation started synchronously
 * first drops the events still queued from earlier ones, so that its wait reads only its own.
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <pthread.h>
#include <time.h>

#define EXPORT __attribute__((visibility("default")))
#define NTAGS 3
#define WORDS 32
#define NSETTINGS 32
#define QUEUE 256
#define EVENT_BYTES 640

/* response codes this stand-in returns */
enum { RC_OK = 0, RC_FAILED = 1, RC_NOT_OPEN = 2, RC_BUSY = 3, RC_BAD_PARAM = 4, RC_NO_SETTINGS = 5 };
/* event types that Reader decodes */
enum { EV_DEBUG = 4, EV_TAG = 5, EV_MEMORY = 6, EV_END = 20 };

typedef struct { int32_t bank, bitOffset, bitLength; uint8_t mask[32]; int32_t action; } Criterion;

typedef struct {
    uint16_t mem[4][WORDS];
    int locked[4];
    int killed;
    uint16_t permaLock[4][8];
    uint16_t blockLock[8];
    uint32_t blockGroupPwd[8];
    uint32_t areaGroupPwd[8];
} Tag;

static const int bankWords[4] = { 4, WORDS, 4, WORDS };
static Tag tags[NTAGS];
static char settingName[NSETTINGS][32], settingValue[NSETTINGS][64];
static int settingCount;
static int isOpen, isBusy, modelType, tagType;
static uint8_t queue[QUEUE][EVENT_BYTES];
static int queueHead, queueCount;
static uint8_t current[EVENT_BYTES];
static char text[640];
static Criterion stored[8];
static int storedCount;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

static void put32(uint8_t *p, uint32_t v) { p[0] = v; p[1] = v >> 8; p[2] = v >> 16; p[3] = v >> 24; }

static void push(int type, const uint8_t *payload, int size, int value)
{
    struct timespec ts;
    if (queueCount == QUEUE || size > EVENT_BYTES - 16)
        return;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    uint8_t *e = queue[(queueHead + queueCount++) % QUEUE];
    put32(e, type);
    put32(e + 4, size);
    put32(e + 8, value);
    put32(e + 12, (uint32_t)(ts.tv_sec * 1000 + ts.tv_nsec / 1000000));
    memcpy(e + 16, payload, size);
}

static void pushEnd(int ok) { uint8_t b = ok ? 1 : 0; push(EV_END, &b, 1, 0); }

/* UTF-16 from the caller into a plain ASCII string */
static void narrow(const uint16_t *ws, char *out, int max)
{
    int i = 0;
    while (ws && ws[i] && i < max - 1) { out[i] = (char)ws[i]; i++; }
    out[i] = 0;
}

static uint32_t password(const uint16_t *ws)
{
    char s[16];
    narrow(ws, s, sizeof s);
    return (uint32_t)strtoul(s, NULL, 16);
}

static int given(const uint16_t *ws) { return ws && ws[0]; }

static uint32_t killPwd(Tag *t) { return ((uint32_t)t->mem[0][0] << 16) | t->mem[0][1]; }
static uint32_t accessPwd(Tag *t) { return ((uint32_t)t->mem[0][2] << 16) | t->mem[0][3]; }
static int epcWords(Tag *t) { return t->mem[1][1] >> 11; }

static void newTag(Tag *t, uint32_t kill, uint32_t access, int n)
{
    memset(t, 0, sizeof *t);
    t->mem[0][0] = kill >> 16; t->mem[0][1] = kill;
    t->mem[0][2] = access >> 16; t->mem[0][3] = access;
    t->mem[1][1] = 0x3000;
    t->mem[1][2] = 0xE200;
    t->mem[1][7] = n;
    t->mem[2][0] = 0xE200; t->mem[2][1] = 0x3412; t->mem[2][3] = n;
}

static void setSetting(const char *name, const char *value)
{
    int i;
    for (i = 0; i < settingCount && strcmp(settingName[i], name); i++)
        ;
    if (i == NSETTINGS)
        return;
    if (i == settingCount)
        settingCount++;
    snprintf(settingName[i], sizeof settingName[i], "%s", name);
    snprintf(settingValue[i], sizeof settingValue[i], "%s", value);
}

static int bit(const uint16_t *words, int n) { return (words[n / 16] >> (15 - n % 16)) & 1; }

static int matches(Tag *t, const Criterion *c)
{
    if (c->bank < 0 || c->bank > 3 || c->bitOffset < 0 || c->bitLength > 256 || c->bitOffset + c->bitLength > bankWords[c->bank] * 16)
        return 0;
    for (int i = 0; i < c->bitLength; i++)
        if (bit(t->mem[c->bank], c->bitOffset + i) != ((c->mask[i / 8] >> (7 - i % 8)) & 1))
            return 0;
    return 1;
}

/* the per-call block (count, pointer, criteria) or else the stored criteria, and the EPC mask */
static int selected(Tag *t, const void *block, const uint16_t *wsMask)
{
    char mask[WORDS * 4 + 1];
    narrow(wsMask, mask, sizeof mask);
    const Criterion *c = stored;
    int n = storedCount;
    if (t->killed || tagType != 0)
        return 0;
    if (block) {
        memcpy(&n, block, 4);
        memcpy(&c, (const uint8_t *)block + 4, sizeof c);
    }
    for (int i = 0; i < n; i++)
        if (matches(t, &c[i]) != (c[i].action == 0))
            return 0;
    if (*mask) {
        char hex[WORDS * 4 + 1] = "";
        for (int i = 0; i < epcWords(t); i++)
            sprintf(hex + i * 4, "%04X", t->mem[1][2 + i]);
        if (strncasecmp(hex, mask, strlen(mask)))
            return 0;
    }
    return 1;
}

static int firstTag(const void *block, const uint16_t *mask)
{
    for (int i = 0; i < NTAGS; i++)
        if (selected(&tags[i], block, mask))
            return i;
    return -1;
}

static void pushTag(Tag *t)
{
    uint8_t b[WORDS * 2 + 4];
    int n = epcWords(t);
    for (int i = 0; i < n; i++) { b[2 * i] = t->mem[1][2 + i] >> 8; b[2 * i + 1] = t->mem[1][2 + i]; }
    b[2 * n] = 0; b[2 * n + 1] = 0; b[2 * n + 2] = t->mem[1][1]; b[2 * n + 3] = t->mem[1][1] >> 8;
    push(EV_TAG, b, 2 * n + 4, 0);
}

static void pushWords(Tag *t, const uint16_t *w, int count)
{
    uint8_t b[WORDS * 2 + 4];
    for (int i = 0; i < count; i++) { b[2 * i] = w[i] >> 8; b[2 * i + 1] = w[i]; }
    b[2 * count] = 0; b[2 * count + 1] = 0; b[2 * count + 2] = t->mem[1][1]; b[2 * count + 3] = t->mem[1][1] >> 8;
    push(EV_MEMORY, b, 2 * count + 4, 0);
}

static int start(void) { return !isOpen ? RC_NOT_OPEN : isBusy ? RC_BUSY : RC_OK; }

/* a continuous operation stays busy until RFID_STOP_OPERATION, which ends it; for returnEpc the
   tag's EPC follows the end event */
static int finishWithEpc(int ok, int continuous, Tag *epcOf)
{
    if (continuous)
        isBusy = 1;
    else
        pushEnd(ok);
    if (ok && epcOf)
        pushTag(epcOf);
    pthread_mutex_unlock(&lock);
    return RC_OK;
}

static int finish(int ok, int continuous) { return finishWithEpc(ok, continuous, NULL); }

/* starts an operation; one that the caller waits for (synchronous) drops the events still queued */
#define BEGIN int rc; pthread_mutex_lock(&lock); if ((rc = start()) != RC_OK) { pthread_mutex_unlock(&lock); return rc; } \
    if (synchronous) queueCount = 0;

static int inventory(const void *block, const uint16_t *mask, int continuous, int synchronous)
{
    BEGIN
    for (int i = 0; i < NTAGS; i++)
        if (selected(&tags[i], block, mask))
            pushTag(&tags[i]);
    return finish(1, continuous);
}

static int readMemory(int bank, int offset, int count, const uint16_t *pwd, const void *block, const uint16_t *mask,
                int continuous, int synchronous, int returnEpc, int withEpc)
{
    BEGIN
    if (bank < 0 || bank > 3 || offset < 0 || count < 0 || offset + count > bankWords[bank])
        return finish(0, continuous);
    if (count == 0)
        count = bankWords[bank] - offset;
    int ok = 0;
    for (int i = 0; i < NTAGS; i++) {
        Tag *t = &tags[i];
        if (!selected(t, block, mask) || (bank == 0 && t->locked[0] && (!given(pwd) || password(pwd) != accessPwd(t))))
            continue;
        if (withEpc)
            pushTag(t);
        pushWords(t, t->mem[bank] + offset, count);
        if (returnEpc)
            pushTag(t);
        ok = 1;
    }
    return finish(ok, continuous);
}

/* words from hex; NULL data erases count words */
static int writeMemory(int bank, int offset, const uint16_t *data, int count, const uint16_t *pwd, const void *block,
                 const uint16_t *mask, int continuous, int synchronous, int returnEpc)
{
    char hex[WORDS * 4 + 1];
    BEGIN
    if (data) {
        narrow(data, hex, sizeof hex);
        count = strlen(hex) / 4;
        if (strlen(hex) % 4)
            return finish(0, continuous);
    }
    int i = firstTag(block, mask);
    if (bank < 0 || bank > 3 || offset < 0 || count <= 0 || offset + count > bankWords[bank] || i < 0)
        return finish(0, continuous);
    Tag *t = &tags[i];
    if (t->locked[bank] && (!given(pwd) || password(pwd) != accessPwd(t)))
        return finish(0, continuous);
    for (int w = 0; w < count; w++) {
        char word[5] = "0000";
        if (data)
            memcpy(word, hex + 4 * w, 4);
        t->mem[bank][offset + w] = (uint16_t)strtoul(word, NULL, 16);
    }
    return finishWithEpc(1, continuous, returnEpc ? t : NULL);
}

/* an operation that needs the tag's access password: the first selected tag, or NULL on failure */
static Tag *secured(const uint16_t *pwd, const void *block, const uint16_t *mask)
{
    int i = firstTag(block, mask);
    if (i < 0 || password(pwd) != accessPwd(&tags[i]))
        return NULL;
    return &tags[i];
}

/* per bank (kill and access share the reserved bank): 0 unlocks, 1 locks so that writes need the
   access password, any other value leaves it as it is */
static int lockBanks(int kill, int access, int epc, int tid, int user, const uint16_t *pwd, const void *block,
                     const uint16_t *mask, int continuous, int synchronous, int returnEpc)
{
    BEGIN
    Tag *t = secured(pwd, block, mask);
    if (t) {
        int v[4] = { kill > access ? kill : access, epc, tid, user };
        for (int b = 0; b < 4; b++)
            if (v[b] == 0 || v[b] == 1)
                t->locked[b] = v[b];
    }
    return finishWithEpc(t != NULL, continuous, returnEpc ? t : NULL);
}

static int killTag(const uint16_t *killPassword, const uint16_t *pwd, const void *block, const uint16_t *mask,
                   int continuous, int synchronous, int returnEpc)
{
    BEGIN
    int i = firstTag(block, mask), ok = 0;
    if (i >= 0 && killPwd(&tags[i]) != 0 && password(killPassword) == killPwd(&tags[i]) &&
        (!given(pwd) || password(pwd) == accessPwd(&tags[i]))) {
        tags[i].killed = ok = 1;
    }
    return finishWithEpc(ok, continuous, ok && returnEpc ? &tags[i] : NULL);
}

EXPORT void RFID_CREATE(void)
{
    pthread_mutex_lock(&lock);
    newTag(&tags[0], 0, 0, 1);
    newTag(&tags[1], 0xAAAA5555, 0x12345678, 2);
    newTag(&tags[2], 0x87654321, 0, 3);
    settingCount = storedCount = queueCount = queueHead = 0;
    isOpen = isBusy = modelType = tagType = 0;
    setSetting("i", "0");
    pthread_mutex_unlock(&lock);
}

EXPORT void RFID_DESTROY(void)
{
    pthread_mutex_lock(&lock);
    isOpen = isBusy = queueCount = 0;
    pthread_mutex_unlock(&lock);
}

EXPORT int RFID_OPEN(const char *szAddr, int nPortOrBaud)
{
    pthread_mutex_lock(&lock);
    isOpen = 1;
    push(EV_DEBUG, (const uint8_t *)"open", 4, nPortOrBaud);
    pthread_mutex_unlock(&lock);
    return RC_OK;
}

EXPORT int RFID_CLOSE(void)
{
    pthread_mutex_lock(&lock);
    int rc = isOpen ? RC_OK : RC_NOT_OPEN;
    isOpen = isBusy = 0;
    pthread_mutex_unlock(&lock);
    return rc;
}

EXPORT int RFID_IS_OPEN(void) { return isOpen; }
EXPORT int RFID_IS_BUSY(void) { return isBusy; }
/* model type 1 stands for a reader with several antenna ports */
EXPORT int RFID_IS_MULTIPORT(void) { return modelType == 1; }
EXPORT void RFID_SET_MODELTYPE(int nModelType) { modelType = nModelType; }
/* the field holds Gen2 tags only (tag type 0); another type finds none */
EXPORT void RFID_SET_TAGTYPE(int nTagType) { tagType = nTagType; }

EXPORT int RFID_STOP_OPERATION(int synchronous)
{
    pthread_mutex_lock(&lock);
    if (isBusy) {
        isBusy = 0;
        pushEnd(1);
    }
    pthread_mutex_unlock(&lock);
    return RC_OK;
}

EXPORT int RFID_GET_EVENT_COUNT(void) { return queueCount; }

EXPORT void *RFID_GET_EVENT(int again)
{
    pthread_mutex_lock(&lock);
    if (!again) {
        memset(current, 0, 84);
        if (queueCount > 0) {
            memcpy(current, queue[queueHead], EVENT_BYTES);
            queueHead = (queueHead + 1) % QUEUE;
            queueCount--;
        }
    }
    pthread_mutex_unlock(&lock);
    return current;
}

EXPORT const char *RFID_RESPONSES_W(const uint16_t *wsCode)
{
    static const char *texts[] = { "Success", "Operation failed", "Reader not open", "Reader busy",
                                   "Invalid parameter", "Settings not found" };
    char code[16];
    narrow(wsCode, code, sizeof code);
    char *end;
    long n = strtol(code, &end, 10);
    return (*code && !*end && n >= 0 && n <= RC_NO_SETTINGS) ? texts[n] : "Unknown response";
}

/* the value behind one leading character, which Reader drops */
EXPORT const char *RFID_GET_SETTING_W(const uint16_t *wsType)
{
    char name[32];
    narrow(wsType, name, sizeof name);
    pthread_mutex_lock(&lock);
    snprintf(text, sizeof text, "=");
    for (int i = 0; i < settingCount; i++)
        if (!strcmp(settingName[i], name))
            snprintf(text, sizeof text, "=%s", settingValue[i]);
    pthread_mutex_unlock(&lock);
    return text;
}

EXPORT void RFID_SET_SETTING_W(const uint16_t *wsType, const uint16_t *wsData)
{
    char name[32], value[64];
    narrow(wsType, name, sizeof name);
    narrow(wsData, value, sizeof value);
    pthread_mutex_lock(&lock);
    setSetting(name, value);
    pthread_mutex_unlock(&lock);
}

EXPORT int RFID_SET_DEFAULT_SETTINGS(void)
{
    pthread_mutex_lock(&lock);
    settingCount = 0;
    setSetting("i", "0");
    pthread_mutex_unlock(&lock);
    return RC_OK;
}

/* settings are kept as name=value lines in the file <name>.cfg in the working folder */
EXPORT int RFID_SAVE_SETTINGS_W(const uint16_t *wsName)
{
    char file[80];
    narrow(wsName, file, 64);
    strcat(file, ".cfg");
    FILE *f = fopen(file, "w");
    if (!f)
        return RC_BAD_PARAM;
    pthread_mutex_lock(&lock);
    for (int i = 0; i < settingCount; i++)
        fprintf(f, "%s=%s\n", settingName[i], settingValue[i]);
    pthread_mutex_unlock(&lock);
    fclose(f);
    return RC_OK;
}

EXPORT int RFID_RESTORE_SETTINGS_W(const uint16_t *wsName)
{
    char file[80], line[100];
    narrow(wsName, file, 64);
    strcat(file, ".cfg");
    FILE *f = fopen(file, "r");
    if (!f)
        return RC_NO_SETTINGS;
    pthread_mutex_lock(&lock);
    settingCount = 0;
    while (fgets(line, sizeof line, f)) {
        char *eq = strchr(line, '=');
        if (!eq)
            continue;
        *eq = 0;
        eq[strcspn(eq + 1, "\r\n") + 1] = 0;
        setSetting(line, eq + 1);
    }
    pthread_mutex_unlock(&lock);
    fclose(f);
    return RC_OK;
}

EXPORT int RFID_CRITERIA_EX(const void *block)
{
    pthread_mutex_lock(&lock);
    storedCount = 0;
    if (block) {
        const Criterion *c;
        memcpy(&storedCount, block, 4);
        memcpy(&c, (const uint8_t *)block + 4, sizeof c);
        if (storedCount > 8)
            storedCount = 8;
        memcpy(stored, c, storedCount * sizeof *c);
    }
    pthread_mutex_unlock(&lock);
    return RC_OK;
}

EXPORT int RFID_INVENTORY_EX(const void *block, int continuous, int synchronous, void *reserved)
{
    return inventory(block, NULL, continuous, synchronous);
}

EXPORT int RFID_INVENTORY_W(const uint16_t *szMask)
{
    return inventory(NULL, szMask, 1, 0);
}

EXPORT int RFID_READ_EX(int bank, int offset, int count, const uint16_t *pwd, const void *block, int continuous,
                        int synchronous, void *reserved)
{
    return readMemory(bank, offset, count, pwd, block, NULL, continuous, synchronous, 0, 0);
}

EXPORT int RFID_REEPC_READ_EX(int bank, int offset, int count, const uint16_t *pwd, const void *block,
                              int continuous, int synchronous, void *reserved, int returnEpc)
{
    return readMemory(bank, offset, count, pwd, block, NULL, continuous, synchronous, returnEpc == 1, 0);
}

EXPORT int RFID_READ_W(int bank, int location, int length, const uint16_t *szMask)
{
    return readMemory(bank, location, length, NULL, NULL, szMask, 0, 0, 0, 0);
}

EXPORT int RFID_INVENTORY_N_READ_W(int bank, int location, int length, const uint16_t *szMask)
{
    return readMemory(bank, location, length, NULL, NULL, szMask, 0, 0, 0, 1);
}

EXPORT int RFID_WRITE_EX(int bank, int offset, const uint16_t *data, const uint16_t *pwd, const void *block,
                         int continuous, int synchronous)
{
    return writeMemory(bank, offset, data, 0, pwd, block, NULL, continuous, synchronous, 0);
}

EXPORT int RFID_REEPC_WRITE_EX(int bank, int offset, const uint16_t *data, const uint16_t *pwd, const void *block,
                               int continuous, int synchronous, int returnEpc)
{
    return writeMemory(bank, offset, data, 0, pwd, block, NULL, continuous, synchronous, returnEpc == 1);
}

EXPORT int RFID_BLOCK_WRITE_EX(int bank, int offset, const uint16_t *data, const uint16_t *pwd, const void *block,
                               int continuous, int synchronous)
{
    return writeMemory(bank, offset, data, 0, pwd, block, NULL, continuous, synchronous, 0);
}

EXPORT int RFID_BURST_WRITE_EX(int bank, int offset, const uint16_t *data, const uint16_t *pwd, const void *block,
                               int continuous, int synchronous)
{
    return writeMemory(bank, offset, data, 0, pwd, block, NULL, continuous, synchronous, 0);
}

EXPORT int RFID_BLOCK_ERASE_EX(int bank, int offset, int count, const uint16_t *pwd, const void *block,
                               int continuous, int synchronous)
{
    return writeMemory(bank, offset, NULL, count, pwd, block, NULL, continuous, synchronous, 0);
}

EXPORT int RFID_BURST_ERASE_EX(int bank, int offset, int count, const uint16_t *pwd, const void *block,
                               int continuous, int synchronous)
{
    return writeMemory(bank, offset, NULL, count, pwd, block, NULL, continuous, synchronous, 0);
}

EXPORT int RFID_WRITE_W(int bank, int location, const uint16_t *szData, const uint16_t *szMask)
{
    return writeMemory(bank, location, szData, 0, NULL, NULL, szMask, 0, 0, 0);
}

EXPORT int RFID_LOCK_EX(int kill, int access, int epc, int tid, int user, const uint16_t *pwd, const void *block,
                        int continuous, int synchronous)
{
    return lockBanks(kill, access, epc, tid, user, pwd, block, NULL, continuous, synchronous, 0);
}

EXPORT int RFID_REEPC_LOCK_EX(int kill, int access, int epc, int tid, int user, const uint16_t *pwd,
                              const void *block, int continuous, int synchronous, int returnEpc)
{
    return lockBanks(kill, access, epc, tid, user, pwd, block, NULL, continuous, synchronous, returnEpc == 1);
}

EXPORT int RFID_LOCK_W(int kill, int access, int epc, int tid, int user, const uint16_t *szMask)
{
    return lockBanks(kill, access, epc, tid, user, NULL, NULL, szMask, 0, 0, 0);
}

EXPORT int RFID_KILL_EX(const uint16_t *wsKillPassword, const uint16_t *pwd, const void *block, int continuous,
                        int synchronous)
{
    return killTag(wsKillPassword, pwd, block, NULL, continuous, synchronous, 0);
}

EXPORT int RFID_REEPC_KILL_EX(const uint16_t *wsKillPassword, const uint16_t *pwd, const void *block,
                              int continuous, int synchronous, int returnEpc)
{
    return killTag(wsKillPassword, pwd, block, NULL, continuous, synchronous, returnEpc == 1);
}

EXPORT int RFID_KILL_W(const uint16_t *szKillPassword, const uint16_t *szMask)
{
    return killTag(szKillPassword, NULL, NULL, szMask, 0, 0, 0);
}

/* block permalock bits: one word of lock bits per block pointer */
EXPORT int RFID_BLOCK_PERMALOCK_EX(int bank, int BlockPtr, int BlockRange, uint32_t Action, const uint16_t *pwd,
                                   const void *block, int continuous, int synchronous)
{
    BEGIN
    Tag *t = secured(pwd, block, NULL);
    int ok = t && bank >= 0 && bank < 4 && BlockPtr >= 0 && BlockPtr < 8;
    if (ok)
        t->permaLock[bank][BlockPtr] |= (uint16_t)Action;
    return finish(ok, continuous);
}

EXPORT int RFID_READ_BLOCK_PERMALOCK_EX(int bank, int BlockPtr, int BlockRange, const uint16_t *pwd,
                                        const void *block, int continuous, int synchronous, void *reserved)
{
    BEGIN
    Tag *t = secured(pwd, block, NULL);
    int ok = t && bank >= 0 && bank < 4 && BlockPtr >= 0 && BlockRange > 0 && BlockPtr + BlockRange <= 8;
    if (ok)
        pushWords(t, t->permaLock[bank] + BlockPtr, BlockRange);
    return finish(ok, continuous);
}

/* MaskAction: the bits to change in its high word, their new values in its low word */
EXPORT int RFID_CHANGE_BLOCKLOCK_EX(int BlockGroupPtr, uint32_t MaskAction, const uint16_t *wsBlockGroupPassword,
                                    const uint16_t *pwd, const void *block, int continuous, int synchronous)
{
    BEGIN
    Tag *t = secured(pwd, block, NULL);
    int ok = t && BlockGroupPtr >= 0 && BlockGroupPtr < 8 &&
             password(wsBlockGroupPassword) == t->blockGroupPwd[BlockGroupPtr];
    if (ok) {
        uint16_t mask = MaskAction >> 16;
        t->blockLock[BlockGroupPtr] = (t->blockLock[BlockGroupPtr] & ~mask) | (MaskAction & mask);
    }
    return finish(ok, continuous);
}

EXPORT int RFID_READ_BLOCKLOCK_EX(int BlockGroupPtr, const uint16_t *pwd, const void *block, int continuous,
                                  int synchronous, void *reserved)
{
    BEGIN
    Tag *t = secured(pwd, block, NULL);
    int ok = t && BlockGroupPtr >= 0 && BlockGroupPtr < 8;
    if (ok)
        pushWords(t, t->blockLock + BlockGroupPtr, 1);
    return finish(ok, continuous);
}

EXPORT int RFID_CHANGE_BLOCKGROUP_PWD_EX(int BlockGroupPtr, const uint16_t *wsNew, const uint16_t *wsCurrent,
                                         const uint16_t *pwd, const void *block, int continuous, int synchronous)
{
    BEGIN
    Tag *t = secured(pwd, block, NULL);
    int ok = t && BlockGroupPtr >= 0 && BlockGroupPtr < 8 && password(wsCurrent) == t->blockGroupPwd[BlockGroupPtr];
    if (ok)
        t->blockGroupPwd[BlockGroupPtr] = password(wsNew);
    return finish(ok, continuous);
}

EXPORT int RFID_CHANGE_AREAGROUP_PWD_EX(int AreaGroupPtr, const uint16_t *wsNew, const uint16_t *wsCurrent,
                                        const uint16_t *pwd, const void *block, int continuous, int synchronous)
{
    BEGIN
    Tag *t = secured(pwd, block, NULL);
    int ok = t && AreaGroupPtr >= 0 && AreaGroupPtr < 8 && password(wsCurrent) == t->areaGroupPwd[AreaGroupPtr];
    if (ok)
        t->areaGroupPwd[AreaGroupPtr] = password(wsNew);
    return finish(ok, continuous);
}

/* the word and area locks check their passwords and keep nothing more */
EXPORT int RFID_CHANGE_WORDLOCK_EX(int bank, int offset, uint32_t MaskAction, const uint16_t *wsBlockGroupPassword,
                                   const uint16_t *pwd, const void *block, int continuous, int synchronous)
{
    BEGIN
    Tag *t = secured(pwd, block, NULL);
    int ok = t && bank >= 0 && bank < 4 && offset >= 0 && offset < bankWords[bank] &&
             password(wsBlockGroupPassword) == t->blockGroupPwd[offset / 16 % 8];
    return finish(ok, continuous);
}

static int areaLock(int AreaGroupPtr, const uint16_t *wsAreaGroupPassword, const uint16_t *pwd, const void *block,
                    int continuous, int synchronous)
{
    BEGIN
    Tag *t = secured(pwd, block, NULL);
    int ok = t && AreaGroupPtr >= 0 && AreaGroupPtr < 8 &&
             (!wsAreaGroupPassword || password(wsAreaGroupPassword) == t->areaGroupPwd[AreaGroupPtr]);
    return finish(ok, continuous);
}

EXPORT int RFID_AREA_READLOCK_EX(int AreaGroupPtr, uint32_t MaskAction, const uint16_t *wsAreaGroupPassword,
                                 const uint16_t *pwd, const void *block, int continuous, int synchronous)
{
    return areaLock(AreaGroupPtr, wsAreaGroupPassword, pwd, block, continuous, synchronous);
}

EXPORT int RFID_AREA_WRITELOCK_EX(int AreaGroupPtr, uint32_t MaskAction, const uint16_t *wsAreaGroupPassword,
                                  const uint16_t *pwd, const void *block, int continuous, int synchronous)
{
    return areaLock(AreaGroupPtr, wsAreaGroupPassword, pwd, block, continuous, synchronous);
}

EXPORT int RFID_AREA_WRITELOCK_WOPWD_EX(int AreaGroupPtr, uint32_t Action, const uint16_t *pwd, const void *block,
                                        int continuous, int synchronous)
{
    return areaLock(AreaGroupPtr, NULL, pwd, block, continuous, synchronous);
}

EXPORT int RFID_CARRIERWAVE_W(void) { return isOpen ? RC_OK : RC_NOT_OPEN; }
