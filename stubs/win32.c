/* Stand-in for the user32.dll and oleacc.dll calls of WebFormInput's modSetForm, built twice, as
   libuser32.so and liboleacc.so, where Mono's DllImport finds "user32.dll" and "oleacc.dll".
   The desktop it stands for: for each HTML file named in the environment variable IE_PAGES (paths
   separated by ':', read again at each EnumWindows), one visible top-level "IEFrame" window with
   one "Internet Explorer_Server" child. The child answers WM_HTML_GETOBJECT, and ObjectFromLresult
   hands back that page's document from the mshtml stand-in, through Mono's embedding API. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define MAXWIN 32
#define WM_SETTEXT 0x0C
#define WM_GETTEXT 0x0D
#define TOP(i) (0x1000 + 16 * (i))
#define CHILD(i) (TOP(i) + 1)

typedef int (*EnumProc)(int hwnd, int lparam);

static char paths[MAXWIN][4096];
static char titles[MAXWIN][1024];
static int npages;
static int foreground;
static char messages[16][64];
static int nmessages;

static void read_pages(void) {
    char list[MAXWIN * 4096];
    const char *env = getenv("IE_PAGES");
    char *save = NULL, *tok;
    int n = 0;
    strncpy(list, env ? env : "", sizeof list - 1);
    list[sizeof list - 1] = 0;
    for (tok = strtok_r(list, ":", &save); tok && n < MAXWIN; tok = strtok_r(NULL, ":", &save), n++) {
        if (strcmp(paths[n], tok) != 0) {
            const char *base = strrchr(tok, '/');
            strncpy(paths[n], tok, sizeof paths[n] - 1);
            strncpy(titles[n], base ? base + 1 : tok, sizeof titles[n] - 1);
        }
    }
    npages = n;
}

/* The page index of a window, top-level or child, or -1. */
static int page_of(int hwnd) {
    int i = (hwnd - 0x1000) / 16;
    if (hwnd < 0x1000 || i >= npages || (hwnd - TOP(i)) > 1) return -1;
    return i;
}

int EnumWindows(EnumProc proc, int lparam) {
    int i;
    read_pages();
    for (i = 0; i < npages; i++)
        if (!proc(TOP(i), lparam)) break;
    return 1;
}

int EnumChildWindows(int parent, EnumProc proc, int lparam) {
    int i = page_of(parent);
    if (i >= 0 && parent == TOP(i)) proc(CHILD(i), lparam);
    return 1;
}

static int copy_text(const char *text, char *buf, int max) {
    int len = (int)strlen(text);
    if (max <= 0) return 0;
    if (len > max - 1) len = max - 1;
    memcpy(buf, text, len);
    buf[len] = 0;
    return len;
}

int GetClassNameA(int hwnd, char *buf, int max) {
    int i = page_of(hwnd);
    if (i < 0) return 0;
    return copy_text(hwnd == TOP(i) ? "IEFrame" : "Internet Explorer_Server", buf, max);
}

int IsWindowVisible(int hwnd) { return page_of(hwnd) >= 0; }

int RegisterWindowMessageA(const char *name) {
    int i;
    for (i = 0; i < nmessages; i++)
        if (strcmp(messages[i], name) == 0) return 0xC000 + i;
    if (nmessages == 16) return 0;
    strncpy(messages[nmessages], name, sizeof messages[0] - 1);
    return 0xC000 + nmessages++;
}

int SendMessageA(int hwnd, int msg, int wparam, char *lparam) {
    int i = page_of(hwnd);
    if (i < 0 || hwnd != TOP(i) || !lparam) return 0;
    if (msg == WM_GETTEXT) return copy_text(titles[i], lparam, wparam);
    if (msg == WM_SETTEXT) {
        size_t len = strnlen(lparam, sizeof titles[0] - 1);
        memcpy(titles[i], lparam, len);
        titles[i][len] = 0;
        return 1;
    }
    return 0;
}

int SendMessageTimeoutA(intptr_t hwnd, int msg, int wparam, int lparam, int flags, int timeout, int *result) {
    int i = page_of((int)hwnd);
    *result = (i >= 0 && hwnd == CHILD(i) && msg == RegisterWindowMessageA("WM_HTML_GETOBJECT")) ? (int)hwnd : 0;
    return 1;
}

int SetWindowLongA(int hwnd, int index, int value) { return 0; }

int SetForegroundWindow(int hwnd) {
    foreground = hwnd;
    return 1;
}

int GetForegroundWindow(void) {
    if (foreground) return foreground;
    read_pages();
    return npages ? TOP(0) : 0;
}

/* oleacc.dll: the mshtml stand-in's HTMLDocumentClass.Open(path) gives the document's IUnknown. */
void *mono_domain_get(void);
void *mono_assembly_name_new(const char *name);
void *mono_assembly_loaded(void *aname);
void *mono_assembly_get_image(void *assembly);
void *mono_class_from_name(void *image, const char *space, const char *name);
void *mono_class_get_method_from_name(void *klass, const char *name, int params);
void *mono_string_new(void *domain, const char *text);
void *mono_runtime_invoke(void *method, void *obj, void **params, void **exc);
void *mono_object_unbox(void *obj);

int ObjectFromLresult(int lresult, void *riid, int wparam, void **object) {
    void *assembly = mono_assembly_loaded(mono_assembly_name_new("mshtml"));
    void *klass, *method, *args[1], *exc = NULL, *ret;
    int i;
    read_pages();
    i = page_of(lresult);
    *object = NULL;
    if (i < 0 || !assembly) return (int)0x80004005;
    klass = mono_class_from_name(mono_assembly_get_image(assembly), "mshtml", "HTMLDocumentClass");
    method = klass ? mono_class_get_method_from_name(klass, "Open", 1) : NULL;
    if (!method) return (int)0x80004005;
    args[0] = mono_string_new(mono_domain_get(), paths[i]);
    ret = mono_runtime_invoke(method, NULL, args, &exc);
    if (exc || !ret) return (int)0x80004005;
    *object = *(void **)mono_object_unbox(ret);
    return 0;
}
