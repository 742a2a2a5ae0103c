// Device side of the program's link on the board's serial port, for the Arduino code the program
// generates: _vp (init, the terminal blocks, the distance sensor) and _vpt.
#ifndef VPSERIAL_H
#define VPSERIAL_H
#include <Arduino.h>

class _VPSerial {
public:
  void init(long baud);
  void str(const char *s);
  void dec(long v);
  void tx(int c);
  int rx();
  int available();
  long ping(int pin);
};

class _VPTerm {
};
#endif
