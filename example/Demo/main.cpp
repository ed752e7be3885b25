#include "stdafx.h"

int main()
{
    printf("%d\n", demo_level());
    return 0;
}
