/* Stand-in for user32.dll on Mono (Linux): the entries that RalleRex declares, SendMessage /
 * SendMessageA / SendMessageW, GetWindowLongA, CreateCaret, ShowCaret, SetCaretPos and
 * GetCaretPos. Mono has no user32; this library hands the calls to Mono's own window layer
 * (System.Windows.Forms.XplatUI and Control) through Mono's exported embedding API, so a message
 * sent to a control is handled by it as on Windows: WM_CHAR types a character, WM_KEYDOWN raises
 * KeyDown and does the key's work, WM_CLEAR deletes the selection. Built by RalleRex.vbproj into
 * libuser32.so beside the exe; App.config maps the DLL name to it. */
#include <stdint.h>

typedef struct _Mono Mono;
extern Mono *mono_get_root_domain(void);
extern Mono *mono_domain_get(void);
extern Mono *mono_thread_attach(Mono *domain);
extern Mono *mono_image_loaded(const char *name);
extern Mono *mono_class_from_name(Mono *image, const char *space, const char *name);
extern Mono *mono_class_get_method_from_name(Mono *klass, const char *name, int count);
extern Mono *mono_class_get_property_from_name(Mono *klass, const char *name);
extern Mono *mono_class_get_field_from_name(Mono *klass, const char *name);
extern Mono *mono_property_get_value(Mono *prop, void *obj, void **params, Mono **exc);
extern Mono *mono_field_get_value_object(Mono *domain, Mono *field, Mono *obj);
extern void mono_field_get_value(Mono *obj, Mono *field, void *value);
extern Mono *mono_runtime_invoke(Mono *method, void *obj, void **params, Mono **exc);
extern Mono *mono_object_get_virtual_method(Mono *obj, Mono *method);
extern Mono *mono_object_isinst(Mono *obj, Mono *klass);
extern void *mono_object_unbox(Mono *obj);
extern Mono *mono_string_new(Mono *domain, const char *text);

#define WM_KEYDOWN 0x0100
#define WM_CHAR 0x0102
#define VK_RETURN 0x0D
#define WM_CLEAR 0x0303
#define EM_GETFIRSTVISIBLELINE 0x00CE
#define GWL_STYLE (-16)
#define WS_CHILD 0x40000000
#define WS_VISIBLE 0x10000000
#define WS_VSCROLL 0x00200000
#define WS_HSCROLL 0x00100000

typedef struct { int32_t x, y; } POINT;

/* The caret position last set, for GetCaretPos when the window layer has no caret. */
static POINT caret_pos;

/* The calling thread's domain: the calls come from managed code, whose objects live there. */
static Mono *domain(void)
{
    if (!mono_domain_get())
        mono_thread_attach(mono_get_root_domain());
    return mono_domain_get();
}

static Mono *swf(const char *name)
{
    Mono *image;
    domain();
    image = mono_image_loaded("System.Windows.Forms");
    return image ? mono_class_from_name(image, "System.Windows.Forms", name) : 0;
}

/* Calls a method of System.Windows.Forms; 0 when it is missing or throws. */
static Mono *call(Mono *klass, const char *name, int count, void *obj, void **args)
{
    Mono *method, *exc = 0, *result;
    if (!klass || !(method = mono_class_get_method_from_name(klass, name, count)))
        return 0;
    if (obj)
        method = mono_object_get_virtual_method(obj, method);
    result = mono_runtime_invoke(method, obj, args, &exc);
    return exc ? 0 : result;
}

static Mono *get(Mono *klass, const char *name, void *obj)
{
    Mono *prop, *exc = 0, *result;
    if (!klass || !(prop = mono_class_get_property_from_name(klass, name)))
        return 0;
    result = mono_property_get_value(prop, obj, 0, &exc);
    return exc ? 0 : result;
}

/* The control that owns a window handle, when it is of the given class. Mono's handles are X
 * window ids, which fit in 32 bits; some declarations pass the handle as a 32-bit Integer. */
static Mono *control(intptr_t hwnd, const char *kind)
{
    void *args[1];
    Mono *obj;
    hwnd = (intptr_t)(uint32_t)hwnd;
    args[0] = &hwnd;
    obj = call(swf("Control"), "FromHandle", 1, 0, args);
    return obj ? mono_object_isinst(obj, swf(kind)) : 0;
}

static intptr_t send(intptr_t hwnd, uint32_t msg, intptr_t wparam, intptr_t lparam)
{
    void *args[4];
    Mono *box, *box2, *tb;
    int32_t msg32 = (int32_t)msg;
    intptr_t h = (intptr_t)(uint32_t)hwnd;
    intptr_t w = (intptr_t)(int32_t)wparam;
    intptr_t l = (intptr_t)(int32_t)lparam;

    switch (msg) {
    case WM_CLEAR:
        /* Deletes the selection of an edit box. */
        if ((tb = control(hwnd, "TextBoxBase")) != 0) {
            args[0] = mono_string_new(domain(), "");
            call(swf("TextBoxBase"), "set_SelectedText", 1, tb, args);
        }
        return 0;
    case EM_GETFIRSTVISIBLELINE:
        /* The line at the top left corner of the box. */
        if ((tb = control(hwnd, "TextBoxBase")) != 0) {
            POINT p = {0, 0};
            args[0] = &p;
            if ((box = call(swf("TextBoxBase"), "GetCharIndexFromPosition", 1, tb, args)) != 0) {
                args[0] = mono_object_unbox(box);
                if ((box2 = call(swf("TextBoxBase"), "GetLineFromCharIndex", 1, tb, args)) != 0)
                    return *(int32_t *)mono_object_unbox(box2);
            }
        }
        return 0;
    }
    if (msg >= 0x0400)
        /* EM_SETPARAFORMAT, EM_SETMARGINS and the other edit-control formatting messages: Mono's
         * text boxes have no line spacing or margins to set, so nothing is done. */
        return 0;
    args[0] = &h;
    args[1] = &msg32;
    args[2] = &w;
    args[3] = &l;
    box = call(swf("XplatUI"), "SendMessage", 4, 0, args);
    if (msg == WM_KEYDOWN && w == VK_RETURN) {
        /* Enter, as typing it does: the key, then the line break that it types (the rich edit
         * control breaks the line on the key itself). */
        msg32 = WM_CHAR;
        call(swf("XplatUI"), "SendMessage", 4, 0, args);
    }
    return box ? *(intptr_t *)mono_object_unbox(box) : 0;
}

intptr_t SendMessage(intptr_t hwnd, uint32_t msg, intptr_t wparam, intptr_t lparam)
{
    return send(hwnd, msg, wparam, lparam);
}

intptr_t SendMessageA(intptr_t hwnd, uint32_t msg, intptr_t wparam, intptr_t lparam)
{
    return send(hwnd, msg, wparam, lparam);
}

intptr_t SendMessageW(intptr_t hwnd, uint32_t msg, intptr_t wparam, intptr_t lparam)
{
    return send(hwnd, msg, wparam, lparam);
}

/* GWL_STYLE answers WS_CHILD, WS_VISIBLE and the scroll bars that the control shows. */
int32_t GetWindowLongA(int32_t hwnd, int32_t index)
{
    Mono *ctl, *value;
    int32_t style = 0;
    if (index != GWL_STYLE || !(ctl = control(hwnd, "Control")))
        return 0;
    if ((value = get(swf("Control"), "Parent", ctl)) != 0)
        style |= WS_CHILD;
    if ((value = get(swf("Control"), "Visible", ctl)) != 0 && *(uint8_t *)mono_object_unbox(value))
        style |= WS_VISIBLE;
    if ((ctl = mono_object_isinst(ctl, swf("ScrollableControl"))) != 0) {
        if ((value = get(swf("ScrollableControl"), "HScroll", ctl)) != 0 && *(uint8_t *)mono_object_unbox(value))
            style |= WS_HSCROLL;
        if ((value = get(swf("ScrollableControl"), "VScroll", ctl)) != 0 && *(uint8_t *)mono_object_unbox(value))
            style |= WS_VSCROLL;
    }
    return style;
}

int32_t CreateCaret(intptr_t hwnd, intptr_t bitmap, int32_t width, int32_t height)
{
    void *args[3];
    intptr_t h = (intptr_t)(uint32_t)hwnd;
    args[0] = &h;
    args[1] = &width;
    args[2] = &height;
    call(swf("XplatUI"), "CreateCaret", 3, 0, args);
    return 1;
}

int32_t ShowCaret(intptr_t hwnd)
{
    void *args[2];
    intptr_t h = (intptr_t)(uint32_t)hwnd;
    uint8_t visible = 1;
    args[0] = &h;
    args[1] = &visible;
    call(swf("XplatUI"), "CaretVisible", 2, 0, args);
    return 1;
}

/* The caret of the X11 window layer (XplatUIX11.Caret), boxed; 0 under another layer. */
static Mono *x11caret(Mono **klass)
{
    Mono *x11 = swf("XplatUIX11"), *field;
    *klass = swf("CaretStruct");
    if (!x11 || !*klass || !(field = mono_class_get_field_from_name(x11, "Caret")))
        return 0;
    return mono_field_get_value_object(domain(), field, 0);
}

int32_t SetCaretPos(int32_t x, int32_t y)
{
    Mono *klass, *caret = x11caret(&klass);
    intptr_t owner = 0;
    void *args[3];
    caret_pos.x = x;
    caret_pos.y = y;
    if (caret)
        mono_field_get_value(caret, mono_class_get_field_from_name(klass, "Hwnd"), &owner);
    if (owner) {
        args[0] = &owner;
        args[1] = &x;
        args[2] = &y;
        call(swf("XplatUI"), "SetCaretPos", 3, 0, args);
    }
    return 1;
}

int32_t GetCaretPos(POINT *point)
{
    Mono *klass, *caret = x11caret(&klass);
    intptr_t owner = 0;
    if (caret)
        mono_field_get_value(caret, mono_class_get_field_from_name(klass, "Hwnd"), &owner);
    if (owner) {
        mono_field_get_value(caret, mono_class_get_field_from_name(klass, "X"), &caret_pos.x);
        mono_field_get_value(caret, mono_class_get_field_from_name(klass, "Y"), &caret_pos.y);
    }
    if (point)
        *point = caret_pos;
    return 1;
}
