#include "demo.h"

unsigned crc8(const unsigned char *p, int n)
{
    unsigned c = 0;
    while (n-- > 0)
    {
        c = (c << 1) ^ *p++;
    }
    return c & 0xFFu;
}

int demo_level(void)
{
    return DEMO_LEVEL;
}
