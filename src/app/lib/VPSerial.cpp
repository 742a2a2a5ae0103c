#include "VPSerial.h"

// baud 0 leaves the serial port off
void _VPSerial::init(long baud) {
  if (baud > 0) Serial.begin(baud);
}

void _VPSerial::str(const char *s) {
  Serial.print(s);
}

void _VPSerial::dec(long v) {
  Serial.print(v);
}

void _VPSerial::tx(int c) {
  Serial.write(c);
}

// the next character received, -1 if none
int _VPSerial::rx() {
  return Serial.read();
}

int _VPSerial::available() {
  return Serial.available() > 0;
}

// distance in cm measured by an ultrasonic sensor with one signal pin
long _VPSerial::ping(int pin) {
  pinMode(pin, OUTPUT);
  digitalWrite(pin, LOW);
  delayMicroseconds(2);
  digitalWrite(pin, HIGH);
  delayMicroseconds(5);
  digitalWrite(pin, LOW);
  pinMode(pin, INPUT);
  return pulseIn(pin, HIGH, 30000) / 58;
}
