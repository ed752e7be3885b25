#ifndef DEMO_H
#define DEMO_H
int demo_level(void);
unsigned crc8(const unsigned char *p, int n);
#endif
