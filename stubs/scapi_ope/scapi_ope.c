/*
 * Stand-in for scapi_ope.dll, the vendor's Windows library for the Thai ID card reader, which
 * cannot be had here. It exports only the calls that src/SCAPI.vb makes, with its Declare
 * signatures, and answers from a text file of key=value lines named by SCAPI_READER_FILE.
 * No licence is ever there: SetDebugOption always fails.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define SCAPI_FAILED -1
#define SCAPI_STATUS_INCORRECT_PIN 1001
#define SCAPI_STATUS_PIN_CURRENTLY_BLOCKED 1002
#define SCAPI_STATUS_CONDITION_NOT_SATISFIED 1024
#define SCAPI_STATUS_APPLICATION_NOT_EXIST 1101
#define SCAPI_STATUS_INPUT_INCORRECT 1202
#define SCAPI_STATUS_UNKNOWN_READER 2001
#define SCAPI_STATUS_NO_CARD_PRESENT 2002
#define SCAPI_STATUS_READER_NOT_OPEN_YET 2003

static int opened;
static char applet[256];

/* Copies the value of key in the reader file into out; 0 when there is no such key. */
static int get(const char *key, char *out, size_t size)
{
    const char *path = getenv("SCAPI_READER_FILE");
    FILE *f = path ? fopen(path, "r") : NULL;
    char line[4096];
    size_t n = strlen(key);
    int found = 0;

    if (!f)
        return 0;
    while (!found && fgets(line, sizeof line, f)) {
        if (strncmp(line, key, n) == 0 && line[n] == '=') {
            line[strcspn(line, "\r\n")] = 0;
            snprintf(out, size, "%s", line + n + 1);
            found = 1;
        }
    }
    fclose(f);
    return found;
}

static int get_int(const char *key)
{
    char v[32];
    return get(key, v, sizeof v) ? atoi(v) : 0;
}

/* Writes text over the start of the caller's space-filled buffer, never past its length. */
static void put(char *buf, const char *text, size_t count)
{
    size_t len = strlen(buf);
    memcpy(buf, text, count < len ? count : len);
}

static void put_key(char *buf, const char *key)
{
    char v[4096];
    if (get(key, v, sizeof v))
        put(buf, v, strlen(v));
}

/* Whether item is one of the entries of list, separated by sep. */
static int listed(const char *list, const char *item, char sep)
{
    size_t n = strlen(item);
    const char *p = list;

    for (;;) {
        const char *end = strchr(p, sep);
        size_t len = end ? (size_t)(end - p) : strlen(p);
        if (len == n && strncmp(p, item, n) == 0)
            return 1;
        if (!end)
            return 0;
        p = end + 1;
    }
}

static short fail(int *status, int code)
{
    *status = code;
    return SCAPI_FAILED;
}

static short ok(int *status)
{
    *status = 0;
    return 0;
}

short SetDebugOption(int debug_level)
{
    (void)debug_level;
    return SCAPI_FAILED;
}

short ListReader(char *list, int *status)
{
    char v[4096], out[4096] = "";
    char *name;

    if (get("readers", v, sizeof v)) {
        for (name = strtok(v, ";"); name; name = strtok(NULL, ";"))
            snprintf(out + strlen(out), sizeof out - strlen(out), "%02d%s", (int)strlen(name), name);
    }
    put(list, out, strlen(out));
    return ok(status);
}

short OpenReader(char *reader_name, int *status)
{
    char v[4096];

    if (!get("readers", v, sizeof v) || !listed(v, reader_name, ';'))
        return fail(status, SCAPI_STATUS_UNKNOWN_READER);
    opened = 1;
    applet[0] = 0;
    return ok(status);
}

short CloseReader(void)
{
    opened = 0;
    applet[0] = 0;
    return 0;
}

short GetCardStatus(char *atr, int *atrLen, int timeOut, int *cardType, int *status)
{
    char v[4096];

    (void)timeOut;
    if (!opened)
        return fail(status, SCAPI_STATUS_READER_NOT_OPEN_YET);
    if (!get("atr", v, sizeof v))
        return fail(status, SCAPI_STATUS_NO_CARD_PRESENT);
    put(atr, v, strlen(v));
    *atrLen = (int)strlen(v);
    *cardType = get_int("card_type");
    return ok(status);
}

short GetCardInfo(char *card_sn, char *chip, char *os, char *pre_perso, char *perso, int *status)
{
    if (!opened)
        return fail(status, SCAPI_STATUS_READER_NOT_OPEN_YET);
    put_key(card_sn, "card_sn");
    put_key(chip, "chip");
    put_key(os, "os");
    put_key(pre_perso, "pre_perso");
    put_key(perso, "perso");
    return ok(status);
}

short SelectApplet(unsigned char *aid, int aid_size, int *status)
{
    char hex[256] = "", v[4096];
    int i;

    if (!opened)
        return fail(status, SCAPI_STATUS_READER_NOT_OPEN_YET);
    for (i = 0; i < aid_size && i < 127; i++)
        sprintf(hex + 2 * i, "%02X", aid[i]);
    if (!get("applets", v, sizeof v) || !listed(v, hex, ','))
        return fail(status, SCAPI_STATUS_APPLICATION_NOT_EXIST);
    strcpy(applet, hex);
    return ok(status);
}

short GetInfoADM(char *version, int *state, int *authorize, char *laser_number, int *status)
{
    if (!opened)
        return fail(status, SCAPI_STATUS_READER_NOT_OPEN_YET);
    put_key(version, "version");
    *state = get_int("state");
    *authorize = get_int("authorize");
    put_key(laser_number, "laser_number");
    return ok(status);
}

short GetInfoACM(char *version, int *auth_status, int *status)
{
    if (!opened)
        return fail(status, SCAPI_STATUS_READER_NOT_OPEN_YET);
    put_key(version, "version");
    *auth_status = get_int("auth_status");
    return ok(status);
}

short GetInfoTemplate(char *version, int *state, char *share_data, int *status)
{
    if (!opened)
        return fail(status, SCAPI_STATUS_READER_NOT_OPEN_YET);
    put_key(version, "version");
    *state = get_int("state");
    put_key(share_data, "share_data");
    return ok(status);
}

/* The reader's keypad gives entered_pin; the card holds pin and pin_tries. */
short VerifyPIN(int pin_id, int share_data, int *try_remain, int *status)
{
    char pin[256] = "", entered[256] = "";
    int tries = get_int("pin_tries");

    (void)pin_id;
    (void)share_data;
    if (!opened)
        return fail(status, SCAPI_STATUS_READER_NOT_OPEN_YET);
    if (tries <= 0)
        return fail(status, SCAPI_STATUS_PIN_CURRENTLY_BLOCKED);
    get("pin", pin, sizeof pin);
    get("entered_pin", entered, sizeof entered);
    if (strcmp(pin, entered) != 0) {
        *try_remain = tries - 1;
        return fail(status, SCAPI_STATUS_INCORRECT_PIN);
    }
    *try_remain = tries;
    return ok(status);
}

short ReadData(int block_id, int offset, int data_size, char *data_buf, int *status)
{
    char key[300], v[4096];

    if (!opened)
        return fail(status, SCAPI_STATUS_READER_NOT_OPEN_YET);
    if (!applet[0])
        return fail(status, SCAPI_STATUS_CONDITION_NOT_SATISFIED);
    snprintf(key, sizeof key, "%s.%d", applet, block_id);
    if (!get(key, v, sizeof v) || offset < 0 || data_size < 0 || (size_t)offset + data_size > strlen(v))
        return fail(status, SCAPI_STATUS_INPUT_INCORRECT);
    put(data_buf, v + offset, (size_t)data_size);
    return ok(status);
}
