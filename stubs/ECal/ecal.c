/* Stand-in for the ECal module libraries (ecalusb.dll and ECalFunctions.dll): one simulated two-port ECal module
 * attached. It remembers the state it was last set to; the module's real switching is a device's and is not here.
 * Built into libecalstandin.so and mapped in by Mono dllmap entries (PNAUtility.dll.config, PNAGrabber.exe.config). */
#include <string.h>

#define MODEL_MAX 32
#define SERIAL_MAX 32

static const char *model_number = "SIM-ECAL-2P";
static const char *serial_number = "00001";
static int current_state = 0;

/* ecalusb.dll, ordinal 2: set one module state; 0 on success. */
int SetState(int stateValue, unsigned char moduleIndex, unsigned char ignore)
{
    (void)moduleIndex; (void)ignore;
    current_state = stateValue;
    return 0;
}

int GetNumberOfECalModules(void) { return 1; }
int GetECalModelNumberMaxSize(void) { return MODEL_MAX; }
int GetECalSerialNumberMaxSize(void) { return SERIAL_MAX; }

static void copy_text(unsigned char *dest, const char *text, int max)
{
    int n = (int)strlen(text);
    if (n > max - 1) n = max - 1;
    memcpy(dest, text, (size_t)n);
    dest[n] = 0;
}

/* Writes the module's model and serial number, NUL-terminated, into buffers of the reported maximum sizes. */
int GetECalModuleModelSerialNumbers(unsigned char *model, unsigned char *serial, int moduleIndex)
{
    if (moduleIndex != 0) return -1;
    copy_text(model, model_number, MODEL_MAX);
    copy_text(serial, serial_number, SERIAL_MAX);
    return 0;
}

int GetNumberOfECalModulePorts(int moduleIndex) { return moduleIndex == 0 ? 2 : 0; }

/* Open, short, load and a fourth reflect state per port. */
int GetNumberOfECalOnePortStates(int portIndex, int moduleIndex) { return (moduleIndex == 0 && portIndex >= 0 && portIndex < 2) ? 4 : 0; }

int SetECalOnePortState(int portIndex, int stateIndex, int moduleIndex)
{
    if (moduleIndex != 0 || portIndex < 0 || portIndex > 1 || stateIndex < 0 || stateIndex > 3) return -1;
    current_state = 100 + 10 * portIndex + stateIndex;
    return 0;
}

int SetECalThruState(int portIndex1, int portIndex2, int moduleIndex)
{
    if (moduleIndex != 0 || portIndex1 == portIndex2) return -1;
    current_state = 200;
    return 0;
}

int SetECalConfidenceThruState(int portIndex1, int portIndex2, int moduleIndex)
{
    if (moduleIndex != 0 || portIndex1 == portIndex2) return -1;
    current_state = 201;
    return 0;
}
