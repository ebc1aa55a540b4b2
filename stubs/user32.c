/* Stand-in for user32.dll's mouse_event, which is not to be had here. Mono loads it as
 * libuser32.so from the program's folder. It does the real work through the X server that the
 * program draws on (XTest, display from DISPLAY): flag 0x4 sends a left-button release and
 * flag 0x2 a left-button press, the only flags the program uses.
 * On Windows the events join the input queue in the order of the calls, and a press goes to
 * the window under the cursor once the program has handled the release before it. Under X a
 * press goes to the client holding the pointer grab, and Mono keeps its grab on the pressed
 * control until it has handled the release. So each call is sent from a thread of its own, in
 * the order of the calls, and a press only once no grab is held (waiting at most two seconds). */
#include <X11/Xlib.h>
#include <X11/extensions/XTest.h>
#include <pthread.h>
#include <stdlib.h>
#include <unistd.h>

#define MOUSEEVENTF_LEFTDOWN 0x2
#define MOUSEEVENTF_LEFTUP 0x4

struct mouse_event { unsigned long turn; unsigned int flags; };

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static pthread_cond_t next_turn = PTHREAD_COND_INITIALIZER;
static unsigned long issued, served;

static void wait_until_ungrabbed(Display *display)
{
    Window root = DefaultRootWindow(display);
    for (int tries = 0; tries < 400; tries++) {
        if (XGrabPointer(display, root, False, 0, GrabModeAsync, GrabModeAsync, None, None, CurrentTime) != AlreadyGrabbed) {
            XUngrabPointer(display, CurrentTime);
            return;
        }
        usleep(5000);
    }
}

static void *send_in_turn(void *argument)
{
    struct mouse_event *event = argument;
    pthread_mutex_lock(&lock);
    while (served != event->turn)
        pthread_cond_wait(&next_turn, &lock);
    pthread_mutex_unlock(&lock);

    Display *display = XOpenDisplay(NULL);
    if (event->flags & MOUSEEVENTF_LEFTUP)
        XTestFakeButtonEvent(display, Button1, False, CurrentTime);
    if (event->flags & MOUSEEVENTF_LEFTDOWN) {
        wait_until_ungrabbed(display);
        XTestFakeButtonEvent(display, Button1, True, CurrentTime);
    }
    XSync(display, False);
    XCloseDisplay(display);

    pthread_mutex_lock(&lock);
    served++;
    pthread_cond_broadcast(&next_turn);
    pthread_mutex_unlock(&lock);
    free(event);
    return NULL;
}

void mouse_event(unsigned int dwFlags, unsigned int dx, unsigned int dy, unsigned int dwData, void *dwExtraInfo)
{
    struct mouse_event *event = malloc(sizeof *event);
    pthread_t thread;
    pthread_mutex_lock(&lock);
    event->turn = issued++;
    event->flags = dwFlags;
    pthread_mutex_unlock(&lock);
    pthread_create(&thread, NULL, send_in_turn, event);
    pthread_detach(thread);
}
