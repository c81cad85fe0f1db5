/* Stand-in for mcHID.dll, the Windows USB HID DLL, with one PIC18 LCD board attached
 * (vendor 1240, product 129). It keeps the board's 2x40 LCD memory, of which 16 columns show,
 * and after each output report rewrites the file named by MCHID_LCD: the two rows, trailing
 * blanks left off, then "scrolling" while scrolling is on. Board events, one a line, come from
 * the file or FIFO named by MCHID_EVENTS: "unplug", "plug", "button N". Events reach the host
 * window as Mono's Windows Forms takes a posted message: an X11 ClientMessage. */
#include <X11/Xlib.h>
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define VENDOR_ID 1240
#define PRODUCT_ID 129
#define BOARD_HANDLE 1
#define WM_HID_EVENT (0x8000 + 200)
#define NOTIFY_PLUGGED 1
#define NOTIFY_UNPLUGGED 2
#define NOTIFY_CHANGED 3
#define NOTIFY_READ 4
#define COLUMNS 40
#define REPORT_SIZE 65
#define QUEUE_SIZE 16

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Display *display;
static Window host;
static int attached = 1, read_notify, scrolling, cursor_col, cursor_row, lcd_ready;
static char lcd[2][COLUMNS];
static unsigned char queue[QUEUE_SIZE][REPORT_SIZE];
static int queue_first, queue_count;

static void post(long event)
{
    XEvent e;
    memset(&e, 0, sizeof e);
    e.xclient.type = ClientMessage;
    e.xclient.window = host;
    e.xclient.message_type = XInternAtom(display, "_SWF_PostMessageAtom", False);
    e.xclient.format = 32;
    e.xclient.data.l[0] = host;
    e.xclient.data.l[1] = WM_HID_EVENT;
    e.xclient.data.l[2] = event;
    e.xclient.data.l[3] = BOARD_HANDLE;
    if (host) {
        XSendEvent(display, host, False, 0, &e);
        XFlush(display);
    }
}

static void save_lcd(void)
{
    const char *path = getenv("MCHID_LCD");
    char tmp[4096];
    FILE *f;
    int row, len;
    if (!path)
        return;
    snprintf(tmp, sizeof tmp, "%s.tmp", path);
    if (!(f = fopen(tmp, "w")))
        return;
    for (row = 0; row < 2; row++) {
        for (len = COLUMNS; len > 0 && lcd[row][len - 1] == ' '; len--)
            ;
        fprintf(f, "%.*s\n", len, lcd[row]);
    }
    if (scrolling)
        fputs("scrolling\n", f);
    fclose(f);
    rename(tmp, path);
}

static void board_event(const char *line)
{
    int button;
    pthread_mutex_lock(&lock);
    if (strncmp(line, "unplug", 6) == 0) {
        attached = 0;
        post(NOTIFY_UNPLUGGED);
        post(NOTIFY_CHANGED);
    } else if (strncmp(line, "plug", 4) == 0) {
        attached = 1;
        post(NOTIFY_PLUGGED);
        post(NOTIFY_CHANGED);
    } else if (sscanf(line, "button %d", &button) == 1 && attached && queue_count < QUEUE_SIZE) {
        unsigned char *report = queue[(queue_first + queue_count++) % QUEUE_SIZE];
        memset(report, 0, REPORT_SIZE);
        report[2] = (unsigned char)button;
        if (read_notify)
            post(NOTIFY_READ);
    }
    pthread_mutex_unlock(&lock);
}

/* Follows the events file as it grows; a FIFO with no writer reads as its end. */
static void *watch_events(void *path)
{
    char line[256];
    FILE *f = fopen(path, "r");
    if (!f)
        return NULL;
    for (;;) {
        if (fgets(line, sizeof line, f))
            board_event(line);
        else {
            clearerr(f);
            usleep(50000);
        }
    }
}

int Connect(Window host_window)
{
    static pthread_t watcher;
    const char *events = getenv("MCHID_EVENTS");
    pthread_mutex_lock(&lock);
    if (!display && !(display = XOpenDisplay(NULL))) {
        pthread_mutex_unlock(&lock);
        return 0;
    }
    host = host_window;
    if (attached) {
        post(NOTIFY_PLUGGED);
        post(NOTIFY_CHANGED);
    }
    if (events && !watcher)
        pthread_create(&watcher, NULL, watch_events, (void *)events);
    pthread_mutex_unlock(&lock);
    return 1;
}

int Disconnect(void)
{
    pthread_mutex_lock(&lock);
    host = 0;
    pthread_mutex_unlock(&lock);
    return 1;
}

int GetHandle(int vendor_id, int product_id)
{
    return attached && vendor_id == VENDOR_ID && product_id == PRODUCT_ID ? BOARD_HANDLE : 0;
}

int GetVendorID(int handle)
{
    return handle == BOARD_HANDLE ? VENDOR_ID : 0;
}

int GetProductID(int handle)
{
    return handle == BOARD_HANDLE ? PRODUCT_ID : 0;
}

void SetReadNotify(int handle, int value)
{
    if (handle == BOARD_HANDLE)
        read_notify = value;
}

int Read(int handle, unsigned char *data)
{
    int found;
    pthread_mutex_lock(&lock);
    found = handle == BOARD_HANDLE && queue_count > 0;
    if (found) {
        memcpy(data, queue[queue_first], REPORT_SIZE);
        queue_first = (queue_first + 1) % QUEUE_SIZE;
        queue_count--;
    }
    pthread_mutex_unlock(&lock);
    return found;
}

/* An output report: byte 0 the report id, byte 1 the command. */
int WriteEx(int vendor_id, int product_id, const unsigned char *data)
{
    int i;
    if (!GetHandle(vendor_id, product_id))
        return 0;
    pthread_mutex_lock(&lock);
    if (!lcd_ready) {
        memset(lcd, ' ', sizeof lcd);
        lcd_ready = 1;
    }
    switch (data[1]) {
    case 0x80: /* clear */
        memset(lcd, ' ', sizeof lcd);
        cursor_col = cursor_row = 0;
        break;
    case 0x81: /* text: count at byte 2, bytes from 3, at the cursor */
        for (i = 0; i < data[2] && cursor_col < COLUMNS; i++)
            lcd[cursor_row][cursor_col++] = data[3 + i];
        break;
    case 0x82: /* cursor: column at byte 2, row at byte 3 */
        cursor_col = data[2] < COLUMNS ? data[2] : COLUMNS - 1;
        cursor_row = data[3] & 1;
        break;
    case 0x84: /* scrolling on or off */
        scrolling = !scrolling;
        break;
    }
    save_lcd();
    pthread_mutex_unlock(&lock);
    return 1;
}
