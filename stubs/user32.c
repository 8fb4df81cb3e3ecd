/* Stand-in for Windows' user32.dll, built as libuser32.so: the calls the control declares,
   answered from the windows of the X server in $DISPLAY. */
#include <string.h>
#include <X11/Xlib.h>

static Display *display;

static Display *open_display(void)
{
	if (!display)
		display = XOpenDisplay(NULL);
	return display;
}

int GetDesktopWindow(void)
{
	return DefaultRootWindow(open_display());
}

/* GW_CHILD (5): the topmost child; GW_HWNDNEXT (2): the sibling below. XQueryTree lists bottom first. */
int GetWindow(int hWnd, int wCmd)
{
	Window root, parent, *children;
	unsigned int n, i;
	int found = 0;

	if (!XQueryTree(open_display(), hWnd, &root, &parent, &children, &n))
		return 0;
	if (wCmd == 2) {
		XFree(children);
		if (!parent || !XQueryTree(display, parent, &root, &parent, &children, &n))
			return 0;
		for (i = 1; i < n; i++)
			if (children[i] == (Window)hWnd)
				found = children[i - 1];
	} else if (wCmd == 5 && n)
		found = children[n - 1];
	XFree(children);
	return found;
}

typedef struct { int left, top, right, bottom; } RECT;

int GetWindowRect(int hWnd, RECT *rect)
{
	XWindowAttributes a;
	Window child;

	if (!XGetWindowAttributes(open_display(), hWnd, &a))
		return 0;
	XTranslateCoordinates(display, hWnd, a.root, 0, 0, &rect->left, &rect->top, &child);
	rect->right = rect->left + a.width;
	rect->bottom = rect->top + a.height;
	return 1;
}

/* WM_GETTEXT (0x0D) and WM_GETTEXTLENGTH (0x0E), with the window's WM_NAME as its text. */
long SendMessage(long hWnd, unsigned int Msg, long wParam, char *lParam)
{
	char *name = NULL;
	long length = 0;

	if (XFetchName(open_display(), hWnd, &name) && name)
		length = strlen(name);
	if (Msg == 0x0D) {
		if (length >= wParam)
			length = wParam - 1;
		memcpy(lParam, name, length);
		lParam[length] = 0;
	}
	XFree(name);
	return length;
}
