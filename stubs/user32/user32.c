/* Stand-in for the three user32.dll menu calls that MailManager makes (GetSystemMenu, InsertMenu,
 * DeleteMenu), which Mono's own library lacks. Each window gets one menu, a real list of items
 * that starts as a Windows system menu and that InsertMenu and DeleteMenu change by position or by
 * command id. Mapped per function from MailManager.exe.config. */
#include <stdlib.h>
#include <string.h>

#define MF_BYPOSITION 0x400

typedef struct { int id, flags; char *text; } item;
typedef struct menu { void *hwnd; int count; item items[64]; struct menu *next; } menu;

static menu *menus;

/* The items that a Windows system menu holds before a program changes it. */
static const item standard[] = {
    {0xF120, 0, "&Restore"}, {0xF010, 0, "&Move"}, {0xF000, 0, "&Size"}, {0xF020, 0, "Mi&nimize"},
    {0xF030, 0, "Ma&ximize"}, {0, 0x800, ""}, {0xF060, 0, "&Close"}
};

void *GetSystemMenu(void *hwnd, int revert)
{
    menu *m;
    for (m = menus; m && m->hwnd != hwnd; m = m->next) ;
    if (!m) {
        m = calloc(1, sizeof *m);
        m->hwnd = hwnd;
        m->next = menus;
        menus = m;
    }
    if (revert || !m->count) {
        while (m->count) free(m->items[--m->count].text);
        for (; m->count < 7; m->count++) {
            m->items[m->count] = standard[m->count];
            m->items[m->count].text = strdup(standard[m->count].text);
        }
    }
    return revert ? 0 : m;
}

static int find(menu *m, int position, int flags)
{
    int i;
    if (flags & MF_BYPOSITION) return position;
    for (i = 0; i < m->count; i++)
        if (m->items[i].id == position) return i;
    return -1;
}

int InsertMenu(void *hmenu, int position, int flags, int id, const char *text)
{
    menu *m = hmenu;
    int at;
    if (!m || m->count == 64) return 0;
    at = find(m, position, flags);
    if (at < 0 || at > m->count) at = m->count;
    memmove(&m->items[at + 1], &m->items[at], (m->count - at) * sizeof(item));
    m->items[at].id = id;
    m->items[at].flags = flags;
    m->items[at].text = strdup(text ? text : "");
    m->count++;
    return 1;
}

int DeleteMenu(void *hmenu, int position, int flags)
{
    menu *m = hmenu;
    int at;
    if (!m) return 0;
    at = find(m, position, flags);
    if (at < 0 || at >= m->count) return 0;
    free(m->items[at].text);
    memmove(&m->items[at], &m->items[at + 1], (m->count - at - 1) * sizeof(item));
    m->count--;
    return 1;
}
