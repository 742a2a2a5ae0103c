// Device side: included by the Arduino code the program generates after VPServo.h; it brings the
// two-wheel drive _VPMove that the generated code declares next.
#include "VPMove.h"
