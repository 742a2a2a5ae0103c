#include "VPMove.h"
#include "VPServo.h"

extern _VPServo _vps;

_VPMove::_VPMove(int lpin, int rpin, int movec, int turnc) {
  _l = lpin; _r = rpin; _mc = movec; _tc = turnc; _cruise = 50;
}

void _VPMove::init() {
  pinMode(_l, OUTPUT);
  pinMode(_r, OUTPUT);
  brake(1);
}

// motor 1 is the left one, any other the right one
void _VPMove::power(int motor, int power) {
  analogWrite(motor == 1 ? _l : _r, constrain(abs(power), 0, 100) * 255 / 100);
}

void _VPMove::drive(int l, int r, long ms) {
  power(1, l);
  power(2, r);
  delay(ms);
  brake(1);
}

void _VPMove::mm(long dist, int speed) {
  if (speed == 0) speed = _cruise;
  drive(speed, speed, abs(dist) * _mc * 100 / abs(speed));
}

void _VPMove::deg(long angle, int speed) {
  if (speed == 0) speed = _cruise;
  drive(angle > 0 ? speed : 0, angle > 0 ? 0 : speed, abs(angle) * _tc * 100 / abs(speed));
}

void _VPMove::cruise(int speed) {
  _cruise = speed;
}

void _VPMove::brake(int on) {
  if (on) {
    analogWrite(_l, 0);
    analogWrite(_r, 0);
  }
}

void _VPMove::servo(int pin, int pos) {
  _vps.set(pin, pos);
}
