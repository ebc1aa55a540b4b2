/* Stand-in for the Windows MIDI output device (winmm.dll), which is not to be had here.
 * Mono loads it as libwinmm.so from the program's folder. It holds the two calls that the
 * program makes: midiOutOpen hands back a handle, and midiOutShortMsg writes each message it
 * is given on that handle as one line of six upper-case hex digits (status byte lowest, as the
 * program packs it) to standard output, or appends it to the file named by MIDI_OUT. */
#include <stdio.h>
#include <stdlib.h>

#define MMSYSERR_NOERROR 0
#define MMSYSERR_INVALHANDLE 5

static FILE *output;

unsigned int midiOutOpen(void **lphMidiOut, int uDeviceID, void *dwCallback, void *dwInstance, unsigned int dwFlags)
{
    const char *path = getenv("MIDI_OUT");
    if (output == NULL)
        output = (path != NULL && *path != '\0') ? fopen(path, "a") : stdout;
    *lphMidiOut = &output;
    return MMSYSERR_NOERROR;
}

unsigned int midiOutShortMsg(void *hMidiOut, int dwMsg)
{
    if (hMidiOut != &output)
        return MMSYSERR_INVALHANDLE;
    fprintf(output, "%06X\n", (unsigned int)dwMsg & 0xFFFFFF);
    fflush(output);
    return MMSYSERR_NOERROR;
}
