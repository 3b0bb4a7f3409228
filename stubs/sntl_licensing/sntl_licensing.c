/*
 * Stand-in for the Sentinel RMS licensing runtime library that com.sntl.licensing wraps.
 * There is no licence server here, and this stand-in never grants anything: attributes,
 * application contexts and identities are made, kept and deleted locally, but every call that
 * would grant, transfer, install, uninstall, register or report a licence or a feature, and every
 * status look-up, answers with a failure status. No setting, key or date changes that.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define SNTL_SUCCESS 0
#define SNTL_INVALID_ARGUMENT 210001
#define SNTL_NO_SERVER 210003 /* no licence manager answered */
#define SNTL_NO_MEMORY 210007

typedef struct entry {
    char *key, *value;
    struct entry *next;
} entry_t;

typedef struct { entry_t *entries; } attr_t;
/* An application context and an identity each keep a vendor and the attributes they were made with. */
typedef struct { unsigned int vendor_id; attr_t attr; } holder_t;
typedef holder_t app_context_t;
typedef holder_t identity_t;

static char *copy(const char *s)
{
    char *c = malloc(strlen(s) + 1);
    if (c != NULL)
        strcpy(c, s);
    return c;
}

static int put(attr_t *a, const char *key, const char *value)
{
    entry_t *e;
    for (e = a->entries; e != NULL; e = e->next)
        if (strcmp(e->key, key) == 0) {
            char *v = copy(value);
            if (v == NULL)
                return SNTL_NO_MEMORY;
            free(e->value);
            e->value = v;
            return SNTL_SUCCESS;
        }
    e = calloc(1, sizeof *e);
    if (e == NULL || (e->key = copy(key)) == NULL || (e->value = copy(value)) == NULL) {
        if (e != NULL)
            free(e->key);
        free(e);
        return SNTL_NO_MEMORY;
    }
    e->next = a->entries;
    a->entries = e;
    return SNTL_SUCCESS;
}

static void clear(attr_t *a)
{
    while (a->entries != NULL) {
        entry_t *e = a->entries;
        a->entries = e->next;
        free(e->key);
        free(e->value);
        free(e);
    }
}

static int copy_attr(attr_t *to, const attr_t *from)
{
    const entry_t *e;
    for (e = from == NULL ? NULL : from->entries; e != NULL; e = e->next)
        if (put(to, e->key, e->value) != SNTL_SUCCESS)
            return SNTL_NO_MEMORY;
    return SNTL_SUCCESS;
}

int sntl_licensing_attr_new(attr_t **attr)
{
    if (attr == NULL)
        return SNTL_INVALID_ARGUMENT;
    *attr = calloc(1, sizeof **attr);
    return *attr == NULL ? SNTL_NO_MEMORY : SNTL_SUCCESS;
}

int sntl_licensing_attr_set(attr_t *attr, const char *key, const char *value)
{
    if (attr == NULL || key == NULL || value == NULL)
        return SNTL_INVALID_ARGUMENT;
    return put(attr, key, value);
}

void sntl_licensing_attr_delete(attr_t *attr)
{
    if (attr != NULL) {
        clear(attr);
        free(attr);
    }
}

static int holder_new(unsigned int vendor_id, const attr_t *attr, holder_t **holder)
{
    if (holder == NULL)
        return SNTL_INVALID_ARGUMENT;
    *holder = calloc(1, sizeof **holder);
    if (*holder == NULL)
        return SNTL_NO_MEMORY;
    (*holder)->vendor_id = vendor_id;
    if (copy_attr(&(*holder)->attr, attr) != SNTL_SUCCESS) {
        clear(&(*holder)->attr);
        free(*holder);
        *holder = NULL;
        return SNTL_NO_MEMORY;
    }
    return SNTL_SUCCESS;
}

static void holder_delete(holder_t *holder)
{
    if (holder != NULL) {
        clear(&holder->attr);
        free(holder);
    }
}

int sntl_licensing_app_context_new(unsigned int vendor_id, const attr_t *attr, app_context_t **ctx)
{
    return holder_new(vendor_id, attr, ctx);
}

void sntl_licensing_app_context_delete(app_context_t *ctx)
{
    holder_delete(ctx);
}

int sntl_licensing_identity_new(const app_context_t *ctx, const attr_t *attr, identity_t **identity)
{
    return holder_new(ctx == NULL ? 0 : ctx->vendor_id, attr, identity);
}

/* Writes the identity as XML: its vendor and the attributes it was made with. */
int sntl_licensing_identity_serialize(const identity_t *identity, char **output)
{
    const entry_t *e;
    size_t size = 96;
    char *out;
    if (identity == NULL || output == NULL)
        return SNTL_INVALID_ARGUMENT;
    for (e = identity->attr.entries; e != NULL; e = e->next)
        size += 2 * strlen(e->key) + strlen(e->value) + 8;
    out = malloc(size);
    if (out == NULL)
        return SNTL_NO_MEMORY;
    sprintf(out, "<sentinelIdentity vendorId=\"%u\">", identity->vendor_id);
    for (e = identity->attr.entries; e != NULL; e = e->next)
        sprintf(out + strlen(out), "<%s>%s</%s>", e->key, e->value, e->key);
    strcat(out, "</sentinelIdentity>");
    *output = out;
    return SNTL_SUCCESS;
}

void sntl_licensing_identity_delete(identity_t *identity)
{
    holder_delete(identity);
}

/* What needs the licence server is refused: no licence manager answers here, and there is no output. */
static int refuse(char **output)
{
    if (output != NULL)
        *output = NULL;
    return SNTL_NO_SERVER;
}

int sntl_licensing_transfer(void *ctx, const char *action, const char *scope, const attr_t *attr,
                            const char *recipient, char **output)
{
    (void)ctx; (void)action; (void)scope; (void)attr; (void)recipient;
    return refuse(output);
}

int sntl_licensing_install(void *ctx, const char *data, const attr_t *attr, char **output)
{
    (void)ctx; (void)data; (void)attr;
    return refuse(output);
}

int sntl_licensing_uninstall(void *ctx, const char *data, char **output)
{
    (void)ctx; (void)data;
    return refuse(output);
}

int sntl_licensing_get_info(void *ctx, const char *scope, const char *query, char **output)
{
    (void)ctx; (void)scope; (void)query;
    return refuse(output);
}

int sntl_licensing_register_callback(void *ctx, const char *type, void *callback)
{
    (void)ctx; (void)type; (void)callback;
    return SNTL_NO_SERVER;
}

/* The configuration applied to the runtime, kept until cleanup. */
static attr_t configuration;

int sntl_licensing_configure(const attr_t *attr)
{
    return copy_attr(&configuration, attr);
}

void sntl_licensing_cleanup(void)
{
    clear(&configuration);
}

void sntl_licensing_free(void *buffer)
{
    free(buffer);
}
