#include "VPServo.h"

// sends the pulse for 20 periods of 20 ms, long enough for the servo to reach pos
void _VPServo::set(int pin, int pos) {
  pinMode(pin, OUTPUT);
  for (int i = 0; i < 20; i++) {
    digitalWrite(pin, HIGH);
    delayMicroseconds(1500 + pos);
    digitalWrite(pin, LOW);
    delay(18);
  }
}
