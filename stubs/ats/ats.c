/* Stand-in for the ATS plug-in that CAtsAgent loads (Default\ats1.dll and Default\ats2.dll):
   Elapse hands back the last power, brake and reverser positions it was given, with constant
   speed left as it is, and sets nothing else. When the environment variable BVE_ATS_TRACE names a
   file, each call but Elapse appends a line to it, e.g. "KeyDown 6", "SetSignal 3", "DoorOpen",
   "SetBeaconData 3 0 0 42" (type, signal, distance, optional value); without it, nothing is written. */
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#define ATS_VERSION 0x20000

typedef struct { int BrakeNotches, PowerNotches, AtsNotch, B67Notch, Cars; } ATS_VEHICLESPEC;
typedef struct {
    double Location;
    float Speed;
    int Time;
    float BcPressure, MrPressure, ErPressure, BpPressure, SapPressure;
} ATS_VEHICLESTATE;
typedef struct { int Brake, Power, Reverser, ConstSpeed; } ATS_HANDLES;
typedef struct { int Type, Signal; float Distance; int OptionalValue; } ATS_BEACONDATA;

static ATS_HANDLES handles; /* ConstSpeed 0: continue */

static void trace(const char *format, ...)
{
    const char *path = getenv("BVE_ATS_TRACE");
    FILE *f;
    va_list args;
    if (!path || !*path || !(f = fopen(path, "a"))) return;
    va_start(args, format);
    vfprintf(f, format, args);
    va_end(args);
    fputc('\n', f);
    fclose(f);
}

void Load(void) { trace("Load"); }
void Dispose(void) { trace("Dispose"); }
int GetPluginVersion(void) { trace("GetPluginVersion"); return ATS_VERSION; }
void SetVehicleSpec(ATS_VEHICLESPEC spec) { trace("SetVehicleSpec %d %d %d %d %d", spec.BrakeNotches, spec.PowerNotches, spec.AtsNotch, spec.B67Notch, spec.Cars); }
void Initialize(int mode) { trace("Initialize %d", mode); }
ATS_HANDLES Elapse(ATS_VEHICLESTATE state, int *panel, int *sound) { return handles; }
void SetPower(int notch) { handles.Power = notch; trace("SetPower %d", notch); }
void SetBrake(int notch) { handles.Brake = notch; trace("SetBrake %d", notch); }
void SetReverser(int pos) { handles.Reverser = pos; trace("SetReverser %d", pos); }
void KeyDown(int key) { trace("KeyDown %d", key); }
void KeyUp(int key) { trace("KeyUp %d", key); }
void HornBlow(int horn) { trace("HornBlow %d", horn); }
void DoorOpen(void) { trace("DoorOpen"); }
void DoorClose(void) { trace("DoorClose"); }
void SetSignal(int aspect) { trace("SetSignal %d", aspect); }
void SetBeaconData(ATS_BEACONDATA data) { trace("SetBeaconData %d %d %g %d", data.Type, data.Signal, data.Distance, data.OptionalValue); }
