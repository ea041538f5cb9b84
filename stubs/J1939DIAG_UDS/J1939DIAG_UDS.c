/* Stand-in for the adapter DLL J1939DIAG_UDS.dll and the E8 radar ECU behind it, neither of
 * which can be had here. It plays one adapter and one ECU with only the functions that the
 * program calls, in the forms that src/DLLFunctions.vb declares. A negative return is a refusal.
 * The ECU keeps each data identifier as a file named by its four hex digits (F100, F1FD) in the
 * folder ECU of the current directory, and a download's flash image in ECU/flash.bin. The key
 * for security access comes from this stand-in's own algorithm. A Disconnect while a download
 * runs plays a lost bus: GetStatus turns negative and the download fails after its response
 * time-out. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

#define SESSION_DEFAULT 1
#define TRANSFER_EXIT_POSITIVE 0x77
#define BLOCK_SIZE 64
#define RESPONSE_TIMEOUT_US 1250000

typedef struct {
    uint32_t address;
    int length;
    unsigned char data[255];
} Record;

static int connected, session = SESSION_DEFAULT, unlocked;
static int seed_valid;
static unsigned char seed_level;
static uint32_t seed;

static char download_path[4096];
static Record *records;
static int record_count;
static int total_bytes, sent_bytes; /* read by GetStatus while RequestDownload runs */

static uint32_t key_for(unsigned char mode, uint32_t from_seed)
{
    uint32_t key = from_seed ^ (0x9E3779B9u * (mode + 1u));
    key = (key << 11) | (key >> 21);
    return key ^ 0x00E8E8E8u;
}

/* Copies a path of at most nLen characters, reading a backslash as a separator. */
static void copy_path(char *to, int nLen, const char *path)
{
    int i;
    for (i = 0; path && i < nLen && path[i] && i < 4095; i++)
        to[i] = path[i] == '\\' ? '/' : path[i];
    to[i] = '\0';
}

static int nibble(char c)
{
    if (c >= '0' && c <= '9') return c - '0';
    if (c >= 'A' && c <= 'F') return c - 'A' + 10;
    if (c >= 'a' && c <= 'f') return c - 'a' + 10;
    return -1;
}

/* Reads an Intel HEX file into records; 0 when every record is well formed and the file ends
 * with its end-of-file record. */
static int read_hex_file(const char *path)
{
    FILE *file = fopen(path, "r");
    char *line = NULL;
    size_t size = 0;
    uint32_t base = 0;
    int ended = 0;
    if (!file) return -1;
    while (!ended && getline(&line, &size, file) >= 0) {
        unsigned char bytes[260];
        int length = (int)strcspn(line, "\r\n"), count, sum = 0, i;
        uint32_t address;
        if (length == 0) continue;
        count = (length - 1) / 2;
        if (line[0] != ':' || length % 2 == 0 || count < 5 || count > 260) break;
        for (i = 0; i < count; i++) {
            int high = nibble(line[1 + 2 * i]), low = nibble(line[2 + 2 * i]);
            if (high < 0 || low < 0) break;
            bytes[i] = (unsigned char)(high * 16 + low);
            sum += bytes[i];
        }
        if (i < count || bytes[0] + 5 != count || (sum & 0xFF) != 0) break;
        address = (uint32_t)bytes[1] << 8 | bytes[2];
        if (bytes[3] == 0) {
            Record *grown = realloc(records, (record_count + 1) * sizeof(Record));
            if (!grown) break;
            records = grown;
            records[record_count].address = base + address;
            records[record_count].length = bytes[0];
            memcpy(records[record_count].data, bytes + 4, bytes[0]);
            record_count++;
        } else if (bytes[3] == 1) {
            ended = 1;
        } else if ((bytes[3] == 2 || bytes[3] == 4) && bytes[0] == 2) {
            base = ((uint32_t)bytes[4] << 8 | bytes[5]) << (bytes[3] == 2 ? 4 : 16);
        } else if (bytes[3] != 3 && bytes[3] != 5) {
            break;
        }
    }
    free(line);
    fclose(file);
    return ended ? 0 : -1;
}

int Connect(int nLen, const char *sVendorName, int nSpeed, int nMode)
{
    (void)nSpeed;
    (void)nMode;
    if (nLen <= 0 || !sVendorName || !sVendorName[0]) return -1;
    connected = 1;
    session = SESSION_DEFAULT;
    unlocked = seed_valid = 0;
    return 0;
}

int Disconnect(void)
{
    if (!connected) return -1;
    __atomic_store_n(&connected, 0, __ATOMIC_SEQ_CST); /* RequestDownload may be running */
    unlocked = seed_valid = 0;
    session = SESSION_DEFAULT;
    return 0;
}

int StartDiagSession(unsigned char bSessionType)
{
    if (!connected) return -1;
    session = bSessionType;
    unlocked = seed_valid = 0;
    return 0;
}

int RequestSecurityAccess4B(unsigned char bAccessMode, uint32_t *lSeed)
{
    static int seeded;
    if (!connected || session == SESSION_DEFAULT) return -1;
    if (!seeded) {
        srand((unsigned)time(NULL) ^ (unsigned)getpid());
        seeded = 1;
    }
    do {
        seed = (uint32_t)rand() << 16 ^ (uint32_t)rand();
    } while (seed == 0);
    seed_level = bAccessMode;
    seed_valid = 1;
    unlocked = 0;
    *lSeed = seed;
    return 0;
}

int CalcPassword4BytesPABS_E8(unsigned char bAccessMode, uint32_t Seed, uint32_t *Password)
{
    if (!connected) return -1;
    *Password = key_for(bAccessMode, Seed);
    return 0;
}

int ConvertPassword(uint32_t *Numbers, uint32_t Key)
{
    int i;
    if (!connected) return -1;
    for (i = 1; i <= 4; i++)
        Numbers[i] = (Key >> (8 * (4 - i))) & 0xFF;
    return 0;
}

int SendKey4B(int nLen, unsigned char *bytes)
{
    uint32_t key;
    if (!connected || !seed_valid || nLen != 5) return -1;
    seed_valid = 0;
    key = (uint32_t)bytes[1] << 24 | (uint32_t)bytes[2] << 16 | (uint32_t)bytes[3] << 8 | bytes[4];
    if (bytes[0] != seed_level + 1 || key != key_for((unsigned char)session, seed)) return -1;
    unlocked = 1;
    return 0;
}

int ReadDataByID(int nLen, unsigned char *bytes, unsigned char AddrHOB, unsigned char AddrLOB)
{
    char name[16];
    FILE *file;
    int read;
    if (!connected || nLen < 0) return -1;
    snprintf(name, sizeof name, "ECU/%02X%02X", AddrHOB, AddrLOB);
    file = fopen(name, "rb");
    if (!file) return -1;
    read = (int)fread(bytes, 1, (size_t)nLen, file);
    fclose(file);
    return read < nLen ? -1 : 0;
}

int WriteDataByID(unsigned char nLen, unsigned char *bytes, unsigned char AddrHOB, unsigned char AddrLOB)
{
    char name[16];
    FILE *file;
    size_t written;
    if (!connected || !unlocked) return -1;
    snprintf(name, sizeof name, "ECU/%02X%02X", AddrHOB, AddrLOB);
    file = fopen(name, "wb");
    if (!file) return -1;
    written = fwrite(bytes, 1, nLen, file);
    return fclose(file) == 0 && written == nLen ? 0 : -1;
}

int InitializeDownload(int nLen, const char *SentBytes)
{
    int i, total = 0;
    free(records);
    records = NULL;
    record_count = 0;
    __atomic_store_n(&total_bytes, 0, __ATOMIC_SEQ_CST);
    __atomic_store_n(&sent_bytes, 0, __ATOMIC_SEQ_CST);
    copy_path(download_path, nLen, SentBytes);
    if (read_hex_file(download_path) < 0) {
        download_path[0] = '\0';
        return -1;
    }
    for (i = 0; i < record_count; i++)
        total += records[i].length;
    __atomic_store_n(&total_bytes, total, __ATOMIC_SEQ_CST);
    return 0;
}

int RequestDownload(int nLen, const char *SentBytes, unsigned char *MemSize)
{
    char path[4096];
    uint32_t lowest = UINT32_MAX, highest = 0;
    unsigned char *image;
    FILE *file;
    int i, offset, written;
    (void)MemSize;
    copy_path(path, nLen, SentBytes);
    if (!connected || !unlocked || !download_path[0] || strcmp(path, download_path) != 0) return -1;
    for (i = 0; i < record_count; i++) {
        if (records[i].address < lowest) lowest = records[i].address;
        if (records[i].address + records[i].length > highest) highest = records[i].address + records[i].length;
    }
    if (record_count == 0) lowest = 0;
    image = malloc(highest - lowest + 1);
    if (!image) return -1;
    memset(image, 0xFF, highest - lowest);
    __atomic_store_n(&sent_bytes, 0, __ATOMIC_SEQ_CST);
    for (i = 0; i < record_count; i++) {
        for (offset = 0; offset < records[i].length; offset += BLOCK_SIZE) {
            int block = records[i].length - offset < BLOCK_SIZE ? records[i].length - offset : BLOCK_SIZE;
            if (!__atomic_load_n(&connected, __ATOMIC_SEQ_CST)) { /* lost: no answer comes */
                usleep(RESPONSE_TIMEOUT_US);
                free(image);
                return -1;
            }
            memcpy(image + records[i].address - lowest + offset, records[i].data + offset, block);
            usleep(20000);
            __atomic_add_fetch(&sent_bytes, block, __ATOMIC_SEQ_CST);
        }
    }
    file = fopen("ECU/flash.bin", "wb");
    written = file && fwrite(image, 1, highest - lowest, file) == highest - lowest;
    if (file && fclose(file) != 0) written = 0;
    free(image);
    return written ? TRANSFER_EXIT_POSITIVE : -1;
}

int GetStatus(int intMode)
{
    int total = __atomic_load_n(&total_bytes, __ATOMIC_SEQ_CST);
    int sent = __atomic_load_n(&sent_bytes, __ATOMIC_SEQ_CST);
    if (!__atomic_load_n(&connected, __ATOMIC_SEQ_CST)) return -1;
    if (intMode == 1) return total;
    if (intMode == 2) return sent;
    if (intMode == 3) return total ? (int)((long long)sent * 100 / total) : 0;
    return -1;
}
