/*
 * Stand-in for the user32.dll and shell32.dll calls of the VB converter (VideoConverter FuncDLL.vb,
 * FuncDLL.vbs.vb, AutoUpdate.vb), which Mono on Linux does not have. Built by App.vbproj into
 * libuser32.so beside App.exe and mapped there by App.exe.config (dllmap for user32.dll,
 * User32.dll and shell32.dll).
 *
 * SendMessage and PostMessage really deliver: they call System.Windows.Forms' own message
 * dispatch (the internal XplatUI.SendMessage / XplatUI.PostMessage) through Mono's embedding
 * API, in the running runtime (the mono_* symbols come from the mono executable, nothing is
 * linked). A message sent to a window of another thread is handed to that thread and waited
 * for; a posted one is queued and the call returns at once. Either way it reaches the
 * control's WndProc, and from there DefWndProc, as on Windows.
 *
 * For native code (the EncoderDLL replacement posting 0x7E9 to a list item when a conversion
 * ends), from any thread, also one Mono does not know:
 *     int PostMessage(void *hwnd, int msg, intptr_t wparam, intptr_t lparam);
 * returns 1 when queued. Link with -L<dir of libuser32.so> -luser32 -Wl,-rpath,'$ORIGIN', or
 * dlopen("libuser32.so", RTLD_NOW) and dlsym "PostMessage": the library Mono loaded for the
 * program is the same file, so both get the same code. A thread that Mono does not know is
 * attached for the call and detached after it.
 *
 * GetKeyState reads the mouse buttons from Control.MouseButtons. The rest are plain stand-ins
 * that let the code go on: ReleaseCapture, SetWindowPos (the form has already moved itself),
 * AnimateWindow, SetFocus and UnhookWindowsHookEx report success; SetWindowsHookEx reports
 * that no hook was set (the list item then ends its name edit on focus loss instead), and
 * CallNextHookEx returns 0; GetDCEx gives no device context; ShellExecute runs nothing and
 * answers SE_ERR_NOASSOC.
 */
#include <stdint.h>
#include <stddef.h>
#include <mono/jit/jit.h>
#include <mono/metadata/appdomain.h>
#include <mono/metadata/assembly.h>
#include <mono/metadata/class.h>
#include <mono/metadata/object.h>
#include <mono/metadata/threads.h>

#define EXPORT __attribute__((visibility("default")))

static MonoClass *find_class(const char *name)
{
    MonoImage *forms = mono_image_loaded("System.Windows.Forms");
    return forms ? mono_class_from_name(forms, "System.Windows.Forms", name) : NULL;
}

/* Runs a static method of System.Windows.Forms; result is the boxed return value or NULL. */
static MonoObject *invoke(const char *klass, const char *method, int argc, void **args)
{
    MonoThread *attached = NULL;
    if (!mono_domain_get())
        attached = mono_thread_attach(mono_get_root_domain());
    MonoObject *result = NULL, *exc = NULL;
    MonoClass *c = find_class(klass);
    MonoMethod *m = c ? mono_class_get_method_from_name(c, method, argc) : NULL;
    if (m) {
        result = mono_runtime_invoke(m, NULL, args, &exc);
        if (exc)
            result = NULL;
    }
    if (attached)
        mono_thread_detach(attached);
    return result;
}

static intptr_t dispatch(const char *method, void *hwnd, int msg, intptr_t wparam, intptr_t lparam)
{
    void *args[] = { &hwnd, &msg, &wparam, &lparam };
    MonoObject *r = invoke("XplatUI", method, 4, args);
    if (!r)
        return 0;
    /* SendMessage returns IntPtr, PostMessage Boolean. */
    return method[0] == 'S' ? *(intptr_t *)mono_object_unbox(r) : *(uint8_t *)mono_object_unbox(r);
}

EXPORT int SendMessage(void *hwnd, int msg, int wparam, intptr_t lparam)
{
    return (int)dispatch("SendMessage", hwnd, msg, wparam, lparam);
}

EXPORT int PostMessage(void *hwnd, int msg, intptr_t wparam, intptr_t lparam)
{
    return (int)dispatch("PostMessage", hwnd, msg, wparam, lparam);
}

/* Virtual keys of the mouse buttons and the MouseButtons flags that answer them. */
EXPORT short GetKeyState(int vkey)
{
    int flag = vkey == 1 ? 0x100000 : vkey == 2 ? 0x200000 : vkey == 4 ? 0x400000 : 0;
    if (!flag)
        return 0;
    MonoObject *r = invoke("Control", "get_MouseButtons", 0, NULL);
    return r && (*(int32_t *)mono_object_unbox(r) & flag) ? (short)0x8000 : 0;
}

EXPORT int ReleaseCapture(void) { return 1; }

EXPORT int SetWindowPos(void *hwnd, void *after, int x, int y, int cx, int cy, int flags) { return 1; }

EXPORT int AnimateWindow(void *hwnd, int time, int flags) { return 1; }

EXPORT void *SetFocus(void *hwnd) { return hwnd; }

EXPORT void *GetDCEx(void *hwnd, void *region, unsigned flags) { return NULL; }

EXPORT int SetWindowsHookEx(int id, void *proc, void *module, int thread) { return 0; }

EXPORT int UnhookWindowsHookEx(int hook) { return 1; }

EXPORT int CallNextHookEx(int hook, int code, int wparam, void *lparam) { return 0; }

EXPORT void *ShellExecute(void *hwnd, const char *op, const char *file, const char *params, const char *dir, int show)
{
    return (void *)(intptr_t)31;
}
