/* Stand-in for user32.dll, which this machine lacks: SendMessage alone, the one function Form1
 * calls, handed on to Mono's own Windows Forms message layer, System.Windows.Forms.XplatUI, which
 * delivers the message to the window's WndProc on the window's thread. Built as libuser32.so, which
 * Mono's DllImport of "user32.dll" finds; the mono executable supplies the embedding API. The
 * caller is a managed thread, so the call runs in its own application domain. */
#include <mono/jit/jit.h>

void *SendMessage(void *hwnd, unsigned int msg, void *wparam, void *lparam)
{
    static MonoMethod *send;
    if (!send) {
        MonoClass *xplatui = mono_class_from_name(mono_image_loaded("System.Windows.Forms"),
                                                  "System.Windows.Forms", "XplatUI");
        send = mono_class_get_method_from_name(xplatui, "SendMessage", 4);
    }
    void *arguments[] = {&hwnd, &msg, &wparam, &lparam};
    return *(void **)mono_object_unbox(mono_runtime_invoke(send, NULL, arguments, NULL));
}
