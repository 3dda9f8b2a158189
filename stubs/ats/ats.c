/* Stand-in for the ATS plug-in that CAtsAgent loads (Default\ats1.dll and Default\ats2.dll):
   Elapse hands back the last power, brake and reverser positions it was given, with constant
   speed left as it is. So that a test can see what reached it, it writes into panel[0..8] the
   last key pressed and released (+1), the last horn (+1), the count and last aspect of signals,
   the count, type and data of beacons, and the doors (1 open, 2 closed); sound is left alone. */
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
static int seen[9];

void Load(void) {}
void Dispose(void) {}
int GetPluginVersion(void) { return ATS_VERSION; }
void SetVehicleSpec(ATS_VEHICLESPEC spec) {}
void Initialize(int mode) {}
ATS_HANDLES Elapse(ATS_VEHICLESTATE state, int *panel, int *sound)
{
    for (int i = 0; i < 9; i++) panel[i] = seen[i];
    return handles;
}
void SetPower(int notch) { handles.Power = notch; }
void SetBrake(int notch) { handles.Brake = notch; }
void SetReverser(int pos) { handles.Reverser = pos; }
void KeyDown(int key) { seen[0] = key + 1; }
void KeyUp(int key) { seen[1] = key + 1; }
void HornBlow(int horn) { seen[2] = horn + 1; }
void DoorOpen(void) { seen[8] = 1; }
void DoorClose(void) { seen[8] = 2; }
void SetSignal(int aspect) { seen[3]++; seen[4] = aspect; }
void SetBeaconData(ATS_BEACONDATA data) { seen[5]++; seen[6] = data.Type; seen[7] = data.OptionalValue; }
