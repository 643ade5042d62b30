/*
 * Stand-in for the native "CogRuntime" library (the robot simulator's runtime link) that
 * CogCSharpRuntime's Communicator, Device and Control reach through P/Invoke.
 * It holds one simulated NXT robot per communicator: the robot's own device "NXT" with a text
 * control "Config" naming its 3 motor and 4 sensor devices, motors with Speed and Angle
 * (MotorC also a UD2 speed) and sensors with one value control each. It keeps what is set and
 * gives it back; an angle set on a motor counts down at the motor's speed and reads 0 once the
 * turn is done.
 */
#include <math.h>
#include <stdbool.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

enum { T_BOOLEAN = 0x03, T_CHAR = 0x04, T_FLOAT = 0x0B, T_ARRAY = 0x50 };

typedef struct Device Device;

typedef struct Control {
    char name[32];
    unsigned char type, elemType;
    float value;              /* Float / Boolean: the value; Angle: turn left in degrees */
    float data[4];            /* array of Float */
    uint16_t text[64];        /* array of Char (UTF-16) */
    int size;                 /* array size in bytes */
    double since;             /* angle: last time the turn was advanced */
    struct Control *turnSpeed;/* angle: the control whose rpm drives the turn */
} Control;

struct Device {
    char name[32];
    int count;
    Control *controls[3];
    Control own[3];
};

typedef struct Communicator {
    bool connected;
    Device devices[8];
} Communicator;

static double now(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec + ts.tv_nsec / 1e9;
}

static Control *addControl(Device *d, const char *name, unsigned char type)
{
    Control *c = &d->own[d->count];
    strcpy(c->name, name);
    c->type = type;
    d->controls[d->count++] = c;
    return c;
}

static void makeMotor(Device *d, const char *name, bool ud2)
{
    strcpy(d->name, name);
    Control *speed = addControl(d, "Speed", T_FLOAT);
    Control *angle = addControl(d, "Angle", T_FLOAT);
    angle->turnSpeed = ud2 ? addControl(d, "UD2Speed", T_FLOAT) : speed;
}

static void makeSensor(Device *d, const char *name, const char *control, unsigned char type)
{
    strcpy(d->name, name);
    addControl(d, control, type);
}

/* advance a running turn by the time gone at the motor's speed (rpm * 6 degrees a second) */
static void advanceTurn(Control *c)
{
    double t = now();
    if (c->value > 0) {
        c->value -= fabsf(c->turnSpeed->value) * 6.0f * (float)(t - c->since);
        if (c->value < 0)
            c->value = 0;
    }
    c->since = t;
}

/* ---- communicator ---- */

void *createCommunicator(const char *localIP, int localPort, const char *remoteIP, int remotePort,
                         uint64_t timeOutMS)
{
    static const char *config = "MotorA,MotorB,MotorC,Touch1,Light2,Sonar3,Colour4";
    Communicator *comm = calloc(1, sizeof(Communicator));
    Device *nxt = &comm->devices[0];
    strcpy(nxt->name, "NXT");
    Control *cfg = addControl(nxt, "Config", T_ARRAY);
    cfg->elemType = T_CHAR;
    for (int i = 0; config[i]; i++)
        cfg->text[i] = (uint16_t)config[i];
    cfg->size = (int)strlen(config) * 2;
    makeMotor(&comm->devices[1], "MotorA", false);
    makeMotor(&comm->devices[2], "MotorB", false);
    makeMotor(&comm->devices[3], "MotorC", true);
    makeSensor(&comm->devices[4], "Touch1", "Pressed", T_BOOLEAN);
    makeSensor(&comm->devices[5], "Light2", "Light", T_FLOAT);
    makeSensor(&comm->devices[6], "Sonar3", "Distance", T_FLOAT);
    makeSensor(&comm->devices[7], "Colour4", "Colour", T_ARRAY);
    Control *col = comm->devices[7].controls[0];
    col->elemType = T_FLOAT;
    col->size = 4 * sizeof(float);
    col->data[3] = 1.0f;
    return comm;
}

bool tryReconnect(Communicator *comm, uint64_t timeOutMS)
{
    comm->connected = true;
    return comm->connected;
}

bool isAvailable(Communicator *comm)
{
    return comm->connected;
}

void getCommunicatorName(Communicator *comm, char *name)
{
    strcpy(name, comm->devices[0].name);
}

int getDeviceCount(Communicator *comm)
{
    return comm->connected ? 8 : 0;
}

void getDevices(Communicator *comm, Device **devs)
{
    for (int i = 0; i < getDeviceCount(comm); i++)
        devs[i] = &comm->devices[i];
}

void deleteCommunicator(Communicator *comm)
{
    free(comm);
}

/* ---- device ---- */

void getDeviceName(Device *dev, char *name)
{
    strcpy(name, dev->name);
}

int getControlCount(Device *dev)
{
    return dev->count;
}

void getControls(Device *dev, Control **ctrls)
{
    for (int i = 0; i < dev->count; i++)
        ctrls[i] = dev->controls[i];
}

void deleteDevice(Device *dev)
{
    /* devices belong to their communicator and go with deleteCommunicator */
}

/* ---- control ---- */

void getControlName(Control *c, char *name)
{
    strcpy(name, c->name);
}

unsigned char getControlType(Control *c)
{
    return c->type;
}

unsigned char getControlElementType(Control *c)
{
    return c->elemType;
}

float getFloat(Control *c, uint64_t timeOutMS)
{
    if (c->turnSpeed)
        advanceTurn(c);
    return c->value;
}

bool getBoolean(Control *c, uint64_t timeOutMS)
{
    return c->value != 0;
}

void getColour(Control *c, float *data, uint64_t timeOutMS)
{
    memcpy(data, c->data, sizeof c->data);
}

int getArraySize(Control *c)
{
    return c->size;
}

void getArrayData(Control *c, void *data, uint64_t timeOutMS)
{
    memcpy(data, c->elemType == T_CHAR ? (void *)c->text : (void *)c->data, c->size);
}

void forceUpdate(Control *c, uint64_t timeOutMS)
{
    /* values here are always current */
}

/* a set angle starts a turn of that many degrees; a colour is set as a grey level */
void setFloat(Control *c, float value)
{
    if (c->type == T_ARRAY && c->elemType == T_FLOAT) {
        c->data[0] = c->data[1] = c->data[2] = value;
        return;
    }
    if (c->turnSpeed) {
        value = fabsf(value);
        c->since = now();
    }
    c->value = value;
}
