/*
 * Stand-in for the OPC DA server toolkit DLL "WtOPCSvr.dll" (see README, "Stand-ins").
 *
 * Only the entry points that Driver/ServerOPC.vb calls, under plain names; Dlms.exe.config (001_Landador/src/App.config) maps
 * the decorated names of the VB Declares ("_CreateTag@28", ...) to these with <dllmap>/<dllentry>.
 * Written from the callers only. There is no COM, no DCOM and no OPC client interface here: the
 * tags live in memory, nobody can connect, so the client count is always 0 and the callbacks
 * handed over by the Enable* calls are kept but never called.
 *
 * The VB parameters typed Object are marshalled as VARIANT (<MarshalAs(UnmanagedType.Struct)>),
 * so values arrive as VARIANT (by value) or VARIANT* (ByRef). Mono's BSTR on Unix is a UTF-16
 * buffer preceded by its byte length in 4 bytes and allocated with malloc; the copies made here
 * follow that layout, so Mono can read and free the strings handed back by ReadTag.
 */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <pthread.h>

#define EXPORT __attribute__((visibility("default")))

/* ---- minimal VARIANT (16 bytes on 32-bit, 24 on 64-bit) ---------------------------------- */

typedef uint16_t VARTYPE;

enum {
    VT_EMPTY = 0, VT_NULL = 1, VT_BSTR = 8, VT_DISPATCH = 9, VT_VARIANT = 12, VT_UNKNOWN = 13,
    VT_RECORD = 36, VT_ARRAY = 0x2000, VT_BYREF = 0x4000
};

typedef struct {
    VARTYPE vt;
    uint16_t wReserved1, wReserved2, wReserved3;
    union {
        int64_t llVal;
        int32_t lVal;
        double dblVal;
        uint16_t *bstrVal;
        struct IUnknown *punkVal;
        struct { void *pvRecord; void *pRecInfo; } rec;
    } u;
} VARIANT;

/* IUnknown's first three slots; Mono hands values it has no VARIANT type for (DateTime among
 * them) over as VT_DISPATCH pointing at its own COM wrapper of the object, which counts its
 * references through these slots and gives the object back when the pointer comes back. */
typedef struct IUnknown {
    const struct IUnknownVtbl {
        int32_t (*QueryInterface)(struct IUnknown *self, const void *iid, void **out);
        uint32_t (*AddRef)(struct IUnknown *self);
        uint32_t (*Release)(struct IUnknown *self);
    } *lpVtbl;
} IUnknown;

/* ---- BSTR in Mono's Unix layout ---------------------------------------------------------- */

static uint16_t *bstr_copy(const uint16_t *src)
{
    uint32_t bytes = src ? ((const uint32_t *)src)[-1] : 0;
    char *block = malloc(sizeof(uint32_t) + bytes + sizeof(uint16_t));
    if (!block)
        return NULL;
    memcpy(block, &bytes, sizeof(uint32_t));
    if (bytes)
        memcpy(block + sizeof(uint32_t), src, bytes);
    memset(block + sizeof(uint32_t) + bytes, 0, sizeof(uint16_t));
    return (uint16_t *)(block + sizeof(uint32_t));
}

static void bstr_free(uint16_t *b)
{
    if (b)
        free((char *)b - sizeof(uint32_t));
}

static void variant_clear(VARIANT *v)
{
    if (v->vt == VT_BSTR)
        bstr_free(v->u.bstrVal);
    else if ((v->vt == VT_DISPATCH || v->vt == VT_UNKNOWN) && v->u.punkVal)
        v->u.punkVal->lpVtbl->Release(v->u.punkVal);
    memset(v, 0, sizeof(*v));
}

/* Copies a value: scalars (the whole 16/24 bytes, so DECIMAL, which also uses the reserved
 * words, comes along) and BSTR (a copy of the string). An interface (Mono's wrapper of a
 * DateTime, for one) is kept as VT_EMPTY: a reference held here would be released later from
 * native code (RemoveTag, the next update), and Mono 6.8's Release, when the count drops to 0,
 * leaves a handle to the object on the calling thread; if that thread outlives an AppDomain
 * (xunit's runner thread in a test class's Dispose removing a device), unloading the domain
 * aborts ("mono_object_domain (elem->o) != domain"). Arrays, records and by-reference values are
 * refused. */
static int variant_copy(VARIANT *dst, const VARIANT *src)
{
    VARTYPE vt = src->vt;
    if ((vt & (VT_ARRAY | VT_BYREF)) || vt == VT_VARIANT || vt == VT_RECORD)
        return 0;
    if (vt == VT_DISPATCH || vt == VT_UNKNOWN) {
        memset(dst, 0, sizeof(*dst));
        return 1;
    }
    *dst = *src;
    if (vt == VT_BSTR && src->u.bstrVal) {
        dst->u.bstrVal = bstr_copy(src->u.bstrVal);
        if (!dst->u.bstrVal) {
            memset(dst, 0, sizeof(*dst));
            return 0;
        }
    }
    return 1;
}

/* ---- server state ------------------------------------------------------------------------ */

typedef struct {
    int used;              /* 0 = free slot (never created or removed) */
    char *item_id;
    VARIANT value;
    int16_t quality;
    int64_t timestamp;     /* FILETIME, 100 ns since 1601, UTC; 0 = never given */
    int writable;
    int suspended;         /* updates are kept, but not pushed to clients (there are none) */
} Tag;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Tag *tags;          /* handle h is tags[h - 1]; handles start at 1 */
static int tag_count;      /* slots in use or freed */
static int tag_capacity;

static int initialized;
static int server_rate = 1000;
static int server_state;
static char *vendor_info;
static void *callbacks[5]; /* write, disconnect, unknown item, item removal, device read */

static char *str_dup(const char *s)
{
    char *d;
    size_t n;
    if (!s)
        return NULL;
    n = strlen(s) + 1;
    d = malloc(n);
    if (d)
        memcpy(d, s, n);
    return d;
}

static Tag *tag_at(int handle)
{
    if (handle < 1 || handle > tag_count || !tags[handle - 1].used)
        return NULL;
    return &tags[handle - 1];
}

static int tag_find(const char *item_id)
{
    int i;
    for (i = 0; i < tag_count; i++)
        if (tags[i].used && strcmp(tags[i].item_id, item_id) == 0)
            return i + 1;
    return 0;
}

static int store_value(Tag *t, const VARIANT *value, int16_t quality, int64_t timestamp)
{
    VARIANT copy;
    if (!variant_copy(&copy, value))
        return 0;
    variant_clear(&t->value);
    t->value = copy;
    t->quality = quality;
    t->timestamp = timestamp;
    return 1;
}

/* ---- entry points ------------------------------------------------------------------------ */

/* Licensed use switches the toolkit's demo time limit off with a key. A licence stand-in refuses
 * every key (and this stand-in has no time limit to switch off). */
EXPORT int Deactivate30MinTimer(const char *key)
{
    (void)key;
    return 0;
}

EXPORT int ResetServerRate(int rate)
{
    if (rate <= 0)
        return 0;
    pthread_mutex_lock(&lock);
    server_rate = rate;
    pthread_mutex_unlock(&lock);
    return 1;
}

EXPORT int SetVendorInfo(const char *vendor)
{
    pthread_mutex_lock(&lock);
    free(vendor_info);
    vendor_info = str_dup(vendor ? vendor : "");
    pthread_mutex_unlock(&lock);
    return vendor_info != NULL;
}

/* guid points at the first byte of the server's CLSID; only the COM registration would use
 * it, and there is none here. */
EXPORT int InitWTOPCsvr(const uint8_t *guid, int rate)
{
    (void)guid;
    pthread_mutex_lock(&lock);
    if (rate > 0)
        server_rate = rate;
    initialized = 1;
    pthread_mutex_unlock(&lock);
    return 1;
}

static int enable_callback(int slot, void *fn)
{
    pthread_mutex_lock(&lock);
    callbacks[slot] = fn;
    pthread_mutex_unlock(&lock);
    return 1;
}

EXPORT int EnableWriteNotification(void *callback, int handle_item_value)
{
    (void)handle_item_value;
    return enable_callback(0, callback);
}

EXPORT int EnableDisconnectNotification(void *callback) { return enable_callback(1, callback); }
EXPORT int EnableUnknownItemNotification(void *callback) { return enable_callback(2, callback); }
EXPORT int EnableItemRemovalNotification(void *callback) { return enable_callback(3, callback); }
EXPORT int EnableDeviceRead(void *callback) { return enable_callback(4, callback); }

EXPORT void SetServerState(int state)
{
    pthread_mutex_lock(&lock);
    server_state = state;
    pthread_mutex_unlock(&lock);
}

/* Returns the new tag's handle (1, 2, ...), or -1 when the ItemID is empty or already used,
 * or the value cannot be held. */
EXPORT int CreateTag(const char *item_id, VARIANT value, int16_t quality, int writable)
{
    int handle = -1;
    Tag *t;
    if (!item_id || !item_id[0])
        return -1;
    pthread_mutex_lock(&lock);
    if (tag_find(item_id))
        goto done;
    if (tag_count == tag_capacity) {
        int cap = tag_capacity ? tag_capacity * 2 : 64;
        Tag *grown = realloc(tags, (size_t)cap * sizeof(Tag));
        if (!grown)
            goto done;
        tags = grown;
        tag_capacity = cap;
    }
    t = &tags[tag_count];
    memset(t, 0, sizeof(*t));
    t->item_id = str_dup(item_id);
    if (!t->item_id)
        goto done;
    if (!store_value(t, &value, quality, 0)) {
        free(t->item_id);
        goto done;
    }
    t->writable = writable != 0;
    t->used = 1;
    handle = ++tag_count;
done:
    pthread_mutex_unlock(&lock);
    return handle;
}

/* suspend: nonzero (VB passes -1) stops updates to clients, 0 resumes them. */
EXPORT int SuspendTagUpdates(int handle, int suspend)
{
    int ok = 0;
    Tag *t;
    pthread_mutex_lock(&lock);
    if ((t = tag_at(handle)) != NULL) {
        t->suspended = suspend != 0;
        ok = 1;
    }
    pthread_mutex_unlock(&lock);
    return ok;
}

EXPORT int UpdateTag(int handle, VARIANT value, int16_t quality)
{
    int ok = 0;
    Tag *t;
    pthread_mutex_lock(&lock);
    if ((t = tag_at(handle)) != NULL)
        ok = store_value(t, &value, quality, 0);
    pthread_mutex_unlock(&lock);
    return ok;
}

EXPORT int UpdateTagWithTimeStamp(int handle, VARIANT value, int16_t quality, int64_t filetime)
{
    int ok = 0;
    Tag *t;
    pthread_mutex_lock(&lock);
    if ((t = tag_at(handle)) != NULL)
        ok = store_value(t, &value, quality, filetime);
    pthread_mutex_unlock(&lock);
    return ok;
}

/* Replaces *value (whatever it held is freed) with a copy of the tag's value. */
EXPORT int ReadTag(int handle, VARIANT *value)
{
    int ok = 0;
    Tag *t;
    if (!value)
        return 0;
    pthread_mutex_lock(&lock);
    if ((t = tag_at(handle)) != NULL) {
        variant_clear(value);
        ok = variant_copy(value, &t->value);
    }
    pthread_mutex_unlock(&lock);
    return ok;
}

/* The handle is not given out again: a later CreateTag gets a new one. */
EXPORT int RemoveTag(int handle)
{
    int ok = 0;
    Tag *t;
    pthread_mutex_lock(&lock);
    if ((t = tag_at(handle)) != NULL) {
        variant_clear(&t->value);
        free(t->item_id);
        memset(t, 0, sizeof(*t));
        ok = 1;
    }
    pthread_mutex_unlock(&lock);
    return ok;
}

/* No OPC client can connect to this stand-in. */
EXPORT int NumbrClientConnections(void)
{
    return 0;
}

/* Asks the connected clients to disconnect: with none connected there is no one to tell. */
EXPORT void RequestDisconnect(void)
{
    /* no clients: nothing to notify, and the disconnect callback is not called */
}
