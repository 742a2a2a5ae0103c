// Device side: the two-wheel drive _move of the Arduino code the program generates
// (_VPMove _move(left pin, right pin, movec, turnc)). Power and speed are -100..100 % on the PWM
// pins of the motors; movec is the ms a wheel takes for 1 mm at full speed, turnc the ms for a
// turn of 1 degree. Moves and turns go at the cruise speed; a move's second value is its heading
// (0 ahead, 180 back), a turn's its right flag, as the blocks and the simulator have them.
#ifndef VPMOVE_H
#define VPMOVE_H
#include <Arduino.h>

class _VPMove {
public:
  _VPMove(int lpin, int rpin, int movec, int turnc);
  void init();
  void power(int motor, int power);
  void mm(long dist, int heading);
  void deg(long angle, int right);
  void cruise(int speed);
  void brake(int on);
  void servo(int pin, int pos);
private:
  int _l, _r, _mc, _tc, _cruise;
  void drive(int l, int r, long ms);
};
#endif
