/* Stand-in for Windows' user32.dll (placeholder). */
#include <stdint.h>
intptr_t FindWindow(const char *cls, const char *name) { return 0; }
