/*
 * Stand-in for Windows' user32.dll under Mono (built by src/WelroVik.vbproj to libuser32.dll.so
 * beside the exe). It has only the functions the program imports (mduExcel.vb) and the three
 * windows the program looks for, each of which exists while its file exists:
 *   Excel   (class "XLMAIN")           while the workbook named by WELROVIK_EXCEL_BOOK exists;
 *           its caption is "<file name> - Excel"; minimized when the workbook holds the line
 *           "window<TAB>minimized" (the rest of the workbook belongs to stubs/Excel).
 *   Notepad (class "Notepad", child "Edit")                while WELROVIK_NOTEPAD_FILE exists;
 *   TeraPad (class "TTeraPadMainForm", owner GetWindow(,4), child "TEditor")
 *                                                           while WELROVIK_TERAPAD_FILE exists.
 *   An editor is minimized when "<document>.window" holds "minimized".
 * WM_PASTE to an editor's child appends the X clipboard (read with `xclip -o -selection
 * clipboard`) to its document. Environment variables are read at each call.
 * Handles: 1 Excel, 2 Notepad, 3 its Edit, 4 TeraPad, 5 its window, 6 its TEditor.
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define H_EXCEL 1
#define H_NOTEPAD 2
#define H_NOTEPAD_EDIT 3
#define H_TERAPAD 4
#define H_TERAPAD_WINDOW 5
#define H_TERAPAD_EDITOR 6
#define WM_PASTE 0x302

/* The file named by an environment variable, if it exists. */
static const char *file_of(const char *var)
{
    const char *path = getenv(var);
    return (path && *path && access(path, F_OK) == 0) ? path : NULL;
}

static const char *document_of(intptr_t hWnd)
{
    switch (hWnd) {
    case H_NOTEPAD: case H_NOTEPAD_EDIT: return file_of("WELROVIK_NOTEPAD_FILE");
    case H_TERAPAD: case H_TERAPAD_WINDOW: case H_TERAPAD_EDITOR: return file_of("WELROVIK_TERAPAD_FILE");
    }
    return NULL;
}

intptr_t FindWindow(const char *lpClassName, const char *lpWindowName)
{
    if (!lpClassName) return 0;
    if (strcmp(lpClassName, "XLMAIN") == 0) return file_of("WELROVIK_EXCEL_BOOK") ? H_EXCEL : 0;
    if (strcmp(lpClassName, "Notepad") == 0) return file_of("WELROVIK_NOTEPAD_FILE") ? H_NOTEPAD : 0;
    if (strcmp(lpClassName, "TTeraPadMainForm") == 0) return file_of("WELROVIK_TERAPAD_FILE") ? H_TERAPAD : 0;
    return 0;
}

intptr_t FindWindowEx(intptr_t hWndParent, intptr_t hWndChildAfter, const char *lpClassName, const char *lpWindowName)
{
    if (hWndChildAfter || !lpClassName || !document_of(hWndParent)) return 0;
    if (hWndParent == H_NOTEPAD && strcmp(lpClassName, "Edit") == 0) return H_NOTEPAD_EDIT;
    if (hWndParent == H_TERAPAD && strcmp(lpClassName, "TEditor") == 0) return H_TERAPAD_EDITOR;
    return 0;
}

intptr_t GetWindow(intptr_t hWnd, int wCmd)
{
    return (hWnd == H_TERAPAD && wCmd == 4 && document_of(hWnd)) ? H_TERAPAD_WINDOW : 0;
}

int IsIconic(intptr_t hWnd)
{
    char path[4096], line[4096];
    const char *want;
    int minimized = 0;
    FILE *f;

    if (hWnd == H_EXCEL && file_of("WELROVIK_EXCEL_BOOK")) {
        snprintf(path, sizeof path, "%s", getenv("WELROVIK_EXCEL_BOOK"));
        want = "window\tminimized";
    } else if (document_of(hWnd)) {
        snprintf(path, sizeof path, "%s.window", document_of(hWnd));
        want = "minimized";
    } else {
        return 0;
    }
    if (!(f = fopen(path, "r"))) return 0;
    while (!minimized && fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = '\0';
        minimized = strcmp(line, want) == 0;
    }
    fclose(f);
    return minimized;
}

int GetWindowText(intptr_t hWnd, char *lpString, int nMaxCount)
{
    const char *book = hWnd == H_EXCEL ? file_of("WELROVIK_EXCEL_BOOK") : NULL;
    const char *name;

    if (nMaxCount <= 0) return 0;
    lpString[0] = '\0';
    if (!book) return 0;
    name = strrchr(book, '/');
    snprintf(lpString, nMaxCount, "%s - Excel", name ? name + 1 : book);
    return (int)strlen(lpString);
}

int SendMessage(intptr_t hWnd, uint32_t Msg, intptr_t wParam, intptr_t lParam)
{
    char buf[4096];
    size_t n;
    const char *doc = document_of(hWnd);
    FILE *clip, *out;

    if (Msg != WM_PASTE || !doc || (hWnd != H_NOTEPAD_EDIT && hWnd != H_TERAPAD_EDITOR)) return 0;
    if (!(clip = popen("xclip -o -selection clipboard", "r"))) return 0;
    if ((out = fopen(doc, "a"))) {
        while ((n = fread(buf, 1, sizeof buf, clip)) > 0) fwrite(buf, 1, n, out);
        fclose(out);
    }
    pclose(clip);
    return 0;
}
