/*
 * Stand-in for coredll.dll, the Pocket PC's system library, of which the program calls
 * FindWindow, SetForegroundWindow and SendMessage(WM_SYSCOMMAND, SC_CLOSE). Here they work on
 * this machine's X display, where Mono's Windows Forms shows each top-level form as an X window
 * named by its title that accepts WM_DELETE_WINDOW. Mono finds it as libcoredll.so beside the exe.
 */
#include <X11/Xlib.h>
#include <stdint.h>
#include <string.h>

#define WM_SYSCOMMAND 0x0112
#define SC_CLOSE 0xF060

static Display *pantalla(void)
{
    static Display *d;
    if (d == NULL)
        d = XOpenDisplay(NULL);
    return d;
}

/*
 * The topmost shown window under w, w included, whose name is titulo; 0 when there is none.
 * XQueryTree gives the children from the bottom of the stacking order to the top, so they are
 * searched from the last one, as the device searches from the top of the Z order.
 */
static Window busca(Display *d, Window w, const char *titulo)
{
    XWindowAttributes atributos;
    Window raiz, padre, *hijos = NULL, hallada = 0;
    unsigned int n;
    char *nombre = NULL;

    if (XFetchName(d, w, &nombre) && nombre != NULL) {
        int igual = strcmp(nombre, titulo) == 0;
        XFree(nombre);
        if (igual && XGetWindowAttributes(d, w, &atributos) && atributos.map_state == IsViewable)
            return w;
    }
    if (XQueryTree(d, w, &raiz, &padre, &hijos, &n)) {
        while (n > 0 && hallada == 0)
            hallada = busca(d, hijos[--n], titulo);
        if (hijos != NULL)
            XFree(hijos);
    }
    return hallada;
}

intptr_t FindWindow(const char *clase, const char *titulo)
{
    Display *d = pantalla();
    (void)clase;
    if (d == NULL || titulo == NULL)
        return 0;
    return (intptr_t)busca(d, DefaultRootWindow(d), titulo);
}

int SetForegroundWindow(intptr_t ventana)
{
    Display *d = pantalla();
    if (d == NULL || ventana == 0)
        return 0;
    XRaiseWindow(d, (Window)ventana);
    XFlush(d);
    return 1;
}

/* SC_CLOSE asks the window to close as a window manager's close button does. */
int SendMessage(intptr_t ventana, int mensaje, int wParam, int lParam)
{
    Display *d = pantalla();
    XEvent evento;
    (void)lParam;
    if (d == NULL || ventana == 0 || mensaje != WM_SYSCOMMAND || wParam != SC_CLOSE)
        return 0;
    memset(&evento, 0, sizeof evento);
    evento.xclient.type = ClientMessage;
    evento.xclient.window = (Window)ventana;
    evento.xclient.message_type = XInternAtom(d, "WM_PROTOCOLS", False);
    evento.xclient.format = 32;
    evento.xclient.data.l[0] = (long)XInternAtom(d, "WM_DELETE_WINDOW", False);
    evento.xclient.data.l[1] = CurrentTime;
    XSendEvent(d, (Window)ventana, False, NoEventMask, &evento);
    XFlush(d);
    return 0;
}
