// Device side: the servo object _vps of the Arduino code the program generates. pos sets the
// pulse of the servo on pin: 0 is the middle (1500 us), each unit 1 us more.
#ifndef VPSERVO_H
#define VPSERVO_H
#include <Arduino.h>

class _VPServo {
public:
  void set(int pin, int pos);
};
#endif
