#pragma once
#include <stdio.h>
#include "demo.h"
