/* Stand-in for the ATS plug-in that CAtsAgent loads (Default\ats1.dll and Default\ats2.dll):
   Elapse hands back the last power, brake and reverser positions it was given, with constant
   speed left as it is, and writes nothing into the panel and sound arrays. */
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

void Load(void) {}
void Dispose(void) {}
int GetPluginVersion(void) { return ATS_VERSION; }
void SetVehicleSpec(ATS_VEHICLESPEC spec) {}
void Initialize(int mode) {}
ATS_HANDLES Elapse(ATS_VEHICLESTATE state, int *panel, int *sound) { return handles; }
void SetPower(int notch) { handles.Power = notch; }
void SetBrake(int notch) { handles.Brake = notch; }
void SetReverser(int pos) { handles.Reverser = pos; }
void KeyDown(int key) {}
void KeyUp(int key) {}
void HornBlow(int horn) {}
void DoorOpen(void) {}
void DoorClose(void) {}
void SetSignal(int aspect) {}
void SetBeaconData(ATS_BEACONDATA data) {}
