/*
 * A plain stand-in for the game engine, which can't be had. It embeds Mono, loads the scripts'
 * assembly and drives script instances as the engine does: getDataSize, a zeroed block of that
 * many bytes, init, then event methods called by name with the block as their first ref argument.
 * It serves the scripts' [DllImport("__Internal")] functions: each one that shows, plays or
 * changes something prints one line; queries print nothing and answer from the state that the
 * scenario and the scripts set.
 *
 * Usage: engine SCRIPTS.dll [SCENARIO]   (standard input when no scenario is named)
 *   new NAME CLASS             create an instance of a script class
 *   call NAME METHOD ARGS...   call an event; each other parameter takes numbers from ARGS
 *   player ID | time T | key NAME | press C | gamepad 0|1 | reverse 0|1 | story NAME
 */
#include <math.h>
#include <stdarg.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <mono/jit/jit.h>
#include <mono/metadata/assembly.h>
#include <mono/metadata/attrdefs.h>
#include <mono/metadata/mono-config.h>

static intptr_t player;
static float gameTime;
static int gamepad, reverseMode;
static uint32_t story;
static char held[64];
static uint32_t *keys;
static int nkeys;
static struct { uint32_t key; float value; } *vars;
static int nvars;
static unsigned char *active;
static int nsounds;
static char **materials;
static int nmaterials;
static char tipBuffer[4096], subtitleBuffer[4096];

static void say(const char *fmt, ...)
{
    va_list ap;
    va_start(ap, fmt);
    vprintf(fmt, ap);
    va_end(ap);
    putchar('\n');
}

static const char *vec(const float *v)
{
    static char text[4][96];
    static int next;
    char *s = text[next++ % 4];
    snprintf(s, sizeof text[0], "(%g, %g, %g)", v[0], v[1], v[2]);
    return s;
}

static void append(char *buffer, size_t size, const char *what, uint32_t index)
{
    size_t used = strlen(buffer);
    snprintf(buffer + used, size - used, "[%s %u]", what, index);
}

/* Game state */

uint32_t sHashString(const char *str)
{
    uint32_t h = 2166136261u;
    for (; *str; str++)
        h = (h ^ (unsigned char)*str) * 16777619u;
    return h;
}

static void addKey(uint32_t key)
{
    keys = realloc(keys, (nkeys + 1) * sizeof *keys);
    keys[nkeys++] = key;
}

int sGameKeyExists(uint32_t key)
{
    for (int i = 0; i < nkeys; i++)
        if (keys[i] == key)
            return 1;
    return 0;
}

void sAddSceneKey(uint32_t key, const char *name)
{
    say("sAddSceneKey(%u, \"%s\")", key, name);
    addKey(key);
}

/* The index of the float variable KEY, or nvars when there is none. */
static int findVariable(uint32_t key)
{
    int i = 0;
    while (i < nvars && vars[i].key != key)
        i++;
    return i;
}

void sRegisterFloatVariable(uint32_t key, float value)
{
    say("sRegisterFloatVariable(%u, %g)", key, value);
    int i = findVariable(key);
    if (i == nvars)
        vars = realloc(vars, ++nvars * sizeof *vars);
    vars[i].key = key;
    vars[i].value = value;
}

float sGetFloatVariable(uint32_t key, float defaultValue)
{
    int i = findVariable(key);
    return i < nvars ? vars[i].value : defaultValue;
}

float sGetGameTime(void) { return gameTime; }
int sKeyPressed(unsigned char key) { return key != 0 && strchr(held, key) != NULL; }
int sGamepadInUse(void) { return gamepad; }
int sReverseActive(void) { return reverseMode; }
uint32_t sGetLatestStoryKey(void) { return story; }

/* Entities and level flow */

intptr_t sIsPlayer(intptr_t entity) { return entity != 0 && entity == player ? entity : 0; }
void sSyncCheckpoint(intptr_t p) { say("sSyncCheckpoint(%ld)", (long)p); }
void sStoreCheckpoint(intptr_t p) { say("sStoreCheckpoint(%ld)", (long)p); }
void sKillEntity(intptr_t entity) { say("sKillEntity(%ld)", (long)entity); }
void sSendEventToEntity(intptr_t entity, uint32_t id) { say("sSendEventToEntity(%ld, %u)", (long)entity, id); }
uint32_t sNextLevel(void) { say("sNextLevel()"); return 0; }
uint32_t sCompleteLevel(void) { say("sCompleteLevel()"); return 0; }
void sReturnToLevelMenu(void) { say("sReturnToLevelMenu()"); }
void sGotoInfoScreen(void) { say("sGotoInfoScreen()"); }
void sGotoRuins(void) { say("sGotoRuins()"); }

/* Tips, subtitles and text */

void sClearTips(void) { say("sClearTips()"); }
void sAddTipPage(const char *img, const char *text, float time) { say("sAddTipPage(\"%s\", \"%s\", %g)", img, text, time); }
void sDisplayTip(int freeze) { say("sDisplayTip(%d)", freeze); }
void sDisplayTipOverrideSettings(int freeze) { say("sDisplayTipOverrideSettings(%d)", freeze); }
void sHideTip(void) { say("sHideTip()"); }
void sAlignTipBottom(void) { say("sAlignTipBottom()"); }
void sSetTipLooping(int flag) { say("sSetTipLooping(%d)", flag); }
void sDisableTipLooping(void) { say("sDisableTipLooping()"); }
void sClearTipBuffer(void) { tipBuffer[0] = 0; }
void sTipBufferAddLocaleText(uint32_t index) { append(tipBuffer, sizeof tipBuffer, "text", index); }
void sTipBufferAddKeyNameFromInputType(uint32_t type) { append(tipBuffer, sizeof tipBuffer, "key", type); }
void sAddTipPageFromBuffer(float time) { say("sAddTipPageFromBuffer(\"%s\", %g)", tipBuffer, time); }

void sClearSubtitles(void) { say("sClearSubtitles()"); }
void sAddSubtitlePage(const char *text, float time) { say("sAddSubtitlePage(\"%s\", %g)", text, time); }
void sDisplaySubtitle(void) { say("sDisplaySubtitle()"); }
void sHideSubtitle(void) { say("sHideSubtitle()"); }
void sClearSubtitleBuffer(void) { subtitleBuffer[0] = 0; }
void sSubtitleBufferAddLocaleText(uint32_t index) { append(subtitleBuffer, sizeof subtitleBuffer, "text", index); }
void sAddSubtitlePageFromBuffer(float time) { say("sAddSubtitlePageFromBuffer(\"%s\", %g)", subtitleBuffer, time); }

void sDisplayText(const char *img, const char *text, float time) { say("sDisplayText(\"%s\", \"%s\", %g)", img, text, time); }
void sFadeOutText(float time) { say("sFadeOutText(%g)", time); }

/* Sound */

intptr_t sSoundManagerGenerateSoundInstance(const char *path)
{
    active = realloc(active, nsounds + 2);
    active[++nsounds] = 0;
    say("sSoundManagerGenerateSoundInstance(\"%s\") -> %d", path, nsounds);
    return nsounds;
}

static int known(intptr_t id) { return id > 0 && id <= nsounds; }

static void setActive(intptr_t id, int on)
{
    if (known(id))
        active[id] = on;
}

int sSoundInstanceIsActive(intptr_t id) { return known(id) && active[id]; }

void sSoundInstancePlay(intptr_t id, const float *pos, const float *forward)
{
    say("sSoundInstancePlay(%ld, %s, %s)", (long)id, vec(pos), vec(forward));
    setActive(id, 1);
}

void sSoundInstanceStop(intptr_t id)
{
    say("sSoundInstanceStop(%ld)", (long)id);
    setActive(id, 0);
}

void sSoundInstanceFadeOut(intptr_t id, int time)
{
    say("sSoundInstanceFadeOut(%ld, %d)", (long)id, time);
    setActive(id, 0);
}

void sSoundInstanceSetAttribs(intptr_t id, const float *pos, const float *forward)
{
    say("sSoundInstanceSetAttribs(%ld, %s, %s)", (long)id, vec(pos), vec(forward));
}

void sSoundInstancePitch(intptr_t id, float rate) { say("sSoundInstancePitch(%ld, %g)", (long)id, rate); }
void sSoundInstanceVolume(intptr_t id, float rate) { say("sSoundInstanceVolume(%ld, %g)", (long)id, rate); }
void sPlayerPlayerDialogue(intptr_t entity, intptr_t id) { say("sPlayerPlayerDialogue(%ld, %ld)", (long)entity, (long)id); }
float sDistanceToListener(const float *pos) { return sqrtf(pos[0] * pos[0] + pos[1] * pos[1] + pos[2] * pos[2]); }

uint16_t sGetPhysicsMaterialIndex(const char *name)
{
    for (int i = 0; i < nmaterials; i++)
        if (strcmp(materials[i], name) == 0)
            return i;
    materials = realloc(materials, (nmaterials + 1) * sizeof *materials);
    materials[nmaterials] = strdup(name);
    return nmaterials++;
}

/* Script instances */

static MonoImage *image;
static struct instance { char *name; MonoClass *klass; void *block; } *instances;
static int ninstances;

static struct instance *findInstance(const char *name)
{
    for (int i = 0; i < ninstances; i++)
        if (strcmp(instances[i].name, name) == 0)
            return &instances[i];
    say("no instance %s", name);
    return NULL;
}

/* Writes the next numbers of ARGS into a value of type t, a struct's fields in declaration order. */
static void fill(MonoType *t, char *at, char **args, int nargs, int *next)
{
    int type = mono_type_get_type(t);
    if (type == MONO_TYPE_VALUETYPE) {
        MonoClass *k = mono_class_from_mono_type(t);
        MonoClassField *f;
        void *iter = NULL;
        while ((f = mono_class_get_fields(k, &iter)))
            if (!(mono_field_get_flags(f) & MONO_FIELD_ATTR_STATIC))
                fill(mono_field_get_type(f), at + mono_field_get_offset(f) - sizeof(MonoObject), args, nargs, next);
        return;
    }
    double v = *next < nargs ? strtod(args[*next], NULL) : 0;
    (*next)++;
    switch (type) {
    case MONO_TYPE_BOOLEAN: case MONO_TYPE_I1: case MONO_TYPE_U1: *(int8_t *)at = (int8_t)v; break;
    case MONO_TYPE_I2: case MONO_TYPE_U2: case MONO_TYPE_CHAR: *(int16_t *)at = (int16_t)v; break;
    case MONO_TYPE_I4: *(int32_t *)at = (int32_t)v; break;
    case MONO_TYPE_U4: *(uint32_t *)at = (uint32_t)v; break;
    case MONO_TYPE_I8: case MONO_TYPE_U8: *(int64_t *)at = (int64_t)v; break;
    case MONO_TYPE_I: case MONO_TYPE_U: *(intptr_t *)at = (intptr_t)v; break;
    case MONO_TYPE_R4: *(float *)at = (float)v; break;
    case MONO_TYPE_R8: *(double *)at = v; break;
    }
}

/* Formats a number of type t; returns 0 for any other type. */
static int number(MonoType *t, const void *at, char *out, size_t size)
{
    switch (mono_type_get_type(t)) {
    case MONO_TYPE_BOOLEAN: case MONO_TYPE_U1: snprintf(out, size, "%u", *(const uint8_t *)at); return 1;
    case MONO_TYPE_I1: snprintf(out, size, "%d", *(const int8_t *)at); return 1;
    case MONO_TYPE_I2: snprintf(out, size, "%d", *(const int16_t *)at); return 1;
    case MONO_TYPE_U2: case MONO_TYPE_CHAR: snprintf(out, size, "%u", *(const uint16_t *)at); return 1;
    case MONO_TYPE_I4: snprintf(out, size, "%d", *(const int32_t *)at); return 1;
    case MONO_TYPE_U4: snprintf(out, size, "%u", *(const uint32_t *)at); return 1;
    case MONO_TYPE_I8: case MONO_TYPE_U8: snprintf(out, size, "%lld", (long long)*(const int64_t *)at); return 1;
    case MONO_TYPE_I: case MONO_TYPE_U: snprintf(out, size, "%ld", (long)*(const intptr_t *)at); return 1;
    case MONO_TYPE_R4: snprintf(out, size, "%g", *(const float *)at); return 1;
    case MONO_TYPE_R8: snprintf(out, size, "%g", *(const double *)at); return 1;
    }
    return 0;
}

/* Calls METHOD of the instance's class, printing its result when asked; returns it boxed, or NULL. */
static MonoObject *call(struct instance *in, const char *method, char **args, int nargs, int report)
{
    MonoMethod *m = mono_class_get_method_from_name(in->klass, method, -1);
    if (!m) {
        say("%s has no %s", mono_class_get_name(in->klass), method);
        return NULL;
    }
    MonoMethodSignature *sig = mono_method_signature(m);
    int n = mono_signature_get_param_count(sig), next = 0, blockGiven = 0;
    void *params[n + 1], *values[n + 1];
    MonoType *types[n + 1];
    const char *names[n + 1];
    mono_method_get_param_names(m, names);
    void *iter = NULL;
    for (int i = 0; i < n; i++) {
        types[i] = mono_signature_get_params(sig, &iter);
        values[i] = NULL;
        if (mono_type_is_byref(types[i]) && !blockGiven) {
            params[i] = in->block;
            blockGiven = 1;
        } else {
            values[i] = calloc(1, mono_class_value_size(mono_class_from_mono_type(types[i]), NULL));
            fill(types[i], values[i], args, nargs, &next);
            params[i] = values[i];
        }
    }
    MonoObject *exc = NULL;
    MonoObject *result = mono_runtime_invoke(m, NULL, params, &exc);
    char text[64];
    if (exc) {
        MonoProperty *p = mono_class_get_property_from_name(mono_object_get_class(exc), "Message");
        char *message = mono_string_to_utf8((MonoString *)mono_property_get_value(p, exc, NULL, NULL));
        say("exception: %s: %s", mono_class_get_name(mono_object_get_class(exc)), message);
        mono_free(message);
        result = NULL;
    } else {
        MonoType *ret = mono_signature_get_return_type(sig);
        if (report && result && number(ret, mono_object_unbox(result), text, sizeof text))
            say("-> %s", text);
        for (int i = 0; i < n; i++)
            if (values[i] && mono_type_is_byref(types[i]) && number(types[i], values[i], text, sizeof text))
                say("-> %s = %s", names[i], text);
    }
    for (int i = 0; i < n; i++)
        free(values[i]);
    return result;
}

static void create(const char *name, const char *className)
{
    MonoClass *k = mono_class_from_name(image, "", className);
    if (!k) {
        say("no class %s", className);
        return;
    }
    struct instance in = { strdup(name), k, NULL };
    MonoObject *size = call(&in, "getDataSize", NULL, 0, 0);
    if (!size)
        return;
    in.block = calloc(1, *(int *)mono_object_unbox(size));
    instances = realloc(instances, (ninstances + 1) * sizeof *instances);
    instances[ninstances] = in;
    call(&instances[ninstances++], "init", NULL, 0, 0);
}

static void run(FILE *scenario)
{
    char line[4096];
    while (fgets(line, sizeof line, scenario)) {
        char *words[256];
        int n = 0;
        for (char *w = strtok(line, " \t\r\n"); w && n < 256; w = strtok(NULL, " \t\r\n"))
            words[n++] = w;
        if (n == 0 || words[0][0] == '#')
            continue;
        const char *c = words[0], *arg = n > 1 ? words[1] : "";
        struct instance *in;
        if (strcmp(c, "new") == 0 && n == 3)
            create(words[1], words[2]);
        else if (strcmp(c, "call") == 0 && n >= 3) {
            if ((in = findInstance(words[1])))
                call(in, words[2], words + 3, n - 3, 1);
        } else if (strcmp(c, "player") == 0)
            player = strtol(arg, NULL, 0);
        else if (strcmp(c, "time") == 0)
            gameTime = strtof(arg, NULL);
        else if (strcmp(c, "key") == 0)
            addKey(sHashString(arg));
        else if (strcmp(c, "press") == 0)
            snprintf(held, sizeof held, "%s", arg);
        else if (strcmp(c, "gamepad") == 0)
            gamepad = atoi(arg);
        else if (strcmp(c, "reverse") == 0)
            reverseMode = atoi(arg);
        else if (strcmp(c, "story") == 0)
            story = sHashString(arg);
        else
            say("unknown command: %s", c);
    }
}

int main(int argc, char **argv)
{
    if (argc < 2) {
        fprintf(stderr, "usage: %s SCRIPTS.dll [SCENARIO]\n", argv[0]);
        return 2;
    }
    FILE *scenario = argc > 2 ? fopen(argv[2], "r") : stdin;
    if (!scenario) {
        perror(argv[2]);
        return 2;
    }
    setvbuf(stdout, NULL, _IOLBF, 0);
    mono_config_parse(NULL);
    MonoDomain *domain = mono_jit_init_version("engine", "v4.0.30319");
    MonoAssembly *assembly = mono_domain_assembly_open(domain, argv[1]);
    if (!assembly) {
        fprintf(stderr, "cannot load %s\n", argv[1]);
        return 2;
    }
    image = mono_assembly_get_image(assembly);
    run(scenario);
    mono_jit_cleanup(domain);
    return 0;
}
