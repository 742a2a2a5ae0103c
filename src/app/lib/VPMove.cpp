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

// the pins give the motors no direction, so every heading drives both wheels ahead
void _VPMove::mm(long dist, int heading) {
  drive(_cruise, _cruise, abs(dist) * _mc * 100 / abs(_cruise));
}

// a turn to the right drives the left wheel, one to the left the right wheel
void _VPMove::deg(long angle, int right) {
  bool r = (right != 0) == (angle > 0);
  drive(r ? _cruise : 0, r ? 0 : _cruise, abs(angle) * _tc * 100 / abs(_cruise));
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
