/* Stand-in for winmm.dll's mixer functions as PRISAREN's MixerControl declares them:
 * one mixer device whose lines each have a volume and a mute control, kept in memory; the
 * analog source line, as on many cards, has a volume control only.
 *
 * The structures follow how Mono marshals MixerControl's VB structures on 64-bit Linux:
 * they have no StructLayout attribute, so VB makes them Sequential and Mono ignores their
 * FieldOffset attributes; Integer fields are 32 bits, name strings are one-byte ByValTStr,
 * IntPtr fields are 8 bytes on an 8-byte boundary. */

#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define MMSYSERR_NOERROR      0
#define MMSYSERR_BADDEVICEID  2
#define MMSYSERR_INVALHANDLE  5
#define MMSYSERR_NOMEM        7
#define MMSYSERR_NOTSUPPORTED 8
#define MMSYSERR_INVALPARAM   11
#define MIXERR_INVALLINE      1024
#define MIXERR_INVALCONTROL   1025
#define MIXERR_INVALVALUE     1026

#define MIXER_OBJECTF_TYPEMASK 0xF0000000u
#define MIXER_OBJECTF_MIXER    0x00000000u
#define MIXER_OBJECTF_HMIXER   0x80000000u

#define MIXER_GETLINEINFOF_COMPONENTTYPE  3
#define MIXER_GETLINECONTROLSF_ONEBYTYPE  2
#define MIXER_GETCONTROLDETAILSF_VALUE    0   /* as MIXER_SETCONTROLDETAILSF_VALUE */
#define MIXER_QUERYMASK                   0xF

#define MIXERLINE_LINEF_ACTIVE  1u
#define MIXERLINE_LINEF_SOURCE  0x80000000u
#define MIXERLINE_TARGETTYPE_UNDEFINED 0
#define MIXERLINE_TARGETTYPE_WAVEOUT   1
#define MIXERLINE_TARGETTYPE_WAVEIN    2
#define MIXERLINE_COMPONENTTYPE_DST_SPEAKERS 4
#define MIXERLINE_COMPONENTTYPE_DST_WAVEIN   7
#define MIXERLINE_COMPONENTTYPE_SRC_FIRST    4096
#define MIXERLINE_COMPONENTTYPE_SRC_WAVEOUT  4104
#define MIXERLINE_COMPONENTTYPE_SRC_ANALOG   4106

#define MIXERCONTROL_CONTROLF_UNIFORM    1u
#define MIXERCONTROL_CONTROLTYPE_MUTE    536936450u
#define MIXERCONTROL_CONTROLTYPE_VOLUME  1342373889u

#define CARD_NAME "Stand-in Sound Card"
#define HANDLE_BASE 0x2000

typedef struct {                 /* MixerControl.MIXERLINE, 172 bytes */
    uint32_t cbStruct, dwDestination, dwSource, dwLineID, fdwLine, dwUser;
    uint32_t dwComponentType, cChannels, cConnections, cControls;
    char szShortName[16];
    char szName[64];
    uint32_t dwType, dwDeviceID, wMid, wPid, vDriverVersion;
    char szPname[32];
} MIXERLINE;

typedef struct {                 /* MixerControl.MIXERCONTROL, 152 bytes */
    uint32_t cbStruct, dwControlID, dwControlType, fdwControl, cMultipleItems;
    char szShortName[16];
    char szName[64];
    int32_t lMinimum, lMaximum;
    uint32_t reserved[11];
} MIXERCONTROL;

typedef struct {                 /* MixerControl.MIXERLINECONTROLS, 32 bytes */
    uint32_t cbStruct, dwLineID, dwControl, cControls, cbmxctrl;
    MIXERCONTROL *pamxctrl;
} MIXERLINECONTROLS;

typedef struct {                 /* MixerControl.MIXERCONTROLDETAILS, 32 bytes */
    uint32_t cbStruct, dwControlID, cChannels, item, cbDetails;
    uint32_t *paDetails;         /* MIXERCONTROLDETAILS_UNSIGNED / _BOOLEAN: one DWORD */
} MIXERCONTROLDETAILS;

_Static_assert(sizeof(MIXERLINE) == 172, "MIXERLINE");
_Static_assert(sizeof(MIXERCONTROL) == 152, "MIXERCONTROL");
_Static_assert(sizeof(MIXERLINECONTROLS) == 32, "MIXERLINECONTROLS");
_Static_assert(sizeof(MIXERCONTROLDETAILS) == 32, "MIXERCONTROLDETAILS");

/* The lines: every MIXERLINE_COMPONENTTYPE_* of MixerControl.vb. The sources are connected
 * to the speakers destination. Each line has control 0 = volume, 1 = mute, but for the analog
 * source, which has no mute. */
struct line {
    uint32_t type;
    const char *shortName, *name;
    uint32_t value[2];           /* volume 0..65535, mute 0/1 */
};

static struct line lines[] = {
    {0, "Undefined", "Undefined Out", {65535, 0}},
    {1, "Digital", "Digital Out", {65535, 0}},
    {2, "Line", "Line Out", {65535, 0}},
    {3, "Monitor", "Monitor", {65535, 0}},
    {4, "Speakers", "Speakers", {65535, 0}},
    {5, "Headphones", "Headphones", {65535, 0}},
    {6, "Telephone", "Telephone Out", {65535, 0}},
    {7, "Recording", "Wave In", {65535, 0}},
    {8, "Voice", "Voice In", {65535, 0}},
    {4096, "Undefined", "Undefined In", {65535, 0}},
    {4097, "Digital", "Digital In", {65535, 0}},
    {4098, "Line In", "Line In", {65535, 0}},
    {4099, "Microphone", "Microphone", {65535, 0}},
    {4100, "SW Synth", "SW Synth", {65535, 0}},
    {4101, "CD Player", "CD Player", {65535, 0}},
    {4102, "Telephone", "Telephone In", {65535, 0}},
    {4103, "PC Speaker", "PC Speaker", {65535, 0}},
    {4104, "Wave", "Wave Out", {65535, 0}},
    {4105, "Aux", "Auxiliary", {65535, 0}},
    {4106, "Analog", "Analog", {65535, 0}},
};
#define NLINES (int)(sizeof lines / sizeof lines[0])
#define NDESTS 9                 /* lines[0..8] are destinations, the rest sources */
#define SPEAKERS 4               /* index of the speakers destination */

static unsigned char *opened;   /* opened[h - HANDLE_BASE] is 1 while handle h is open */
static int nopened;

/* Line IDs as winmm forms them: source index in the high word, destination in the low word;
 * a destination's high word is 0xFFFF. */
static uint32_t line_id(int i)
{
    return i < NDESTS ? 0xFFFF0000u | (uint32_t)i : ((uint32_t)(i - NDESTS) << 16) | SPEAKERS;
}

/* hmxobj names the mixer either by device ID 0 or by a handle from mixerOpen; winmm takes
 * either under MIXER_OBJECTF_MIXER and MIXER_OBJECTF_HMIXER, and MixerControl passes its
 * handle with MIXER_OBJECTF_MIXER. Other object types (wave, MIDI, aux) are not stood in for. */
static int check_mixer(int hmxobj, uint32_t flags)
{
    uint32_t obj = flags & MIXER_OBJECTF_TYPEMASK;
    if (obj != MIXER_OBJECTF_MIXER && obj != MIXER_OBJECTF_HMIXER)
        return MMSYSERR_NOTSUPPORTED;
    if (hmxobj == 0)
        return MMSYSERR_NOERROR;
    if (hmxobj >= HANDLE_BASE && hmxobj < HANDLE_BASE + nopened && opened[hmxobj - HANDLE_BASE])
        return MMSYSERR_NOERROR;
    return MMSYSERR_INVALHANDLE;
}

static void copy_name(char *dst, size_t size, const char *src)
{
    strncpy(dst, src, size - 1);
    dst[size - 1] = 0;
}

uint32_t mixerGetNumDevs(void)
{
    return 1;
}

int mixerOpen(int *phmx, uint32_t uMxId, int dwCallback, int dwInstance, uint32_t fdwOpen)
{
    unsigned char *p;
    (void)dwCallback; (void)dwInstance;
    if ((fdwOpen & MIXER_OBJECTF_TYPEMASK) != MIXER_OBJECTF_MIXER)
        return MMSYSERR_NOTSUPPORTED;
    if (uMxId != 0)
        return MMSYSERR_BADDEVICEID;
    p = realloc(opened, nopened + 1);
    if (!p)
        return MMSYSERR_NOMEM;
    opened = p;
    opened[nopened] = 1;
    *phmx = HANDLE_BASE + nopened++;
    return MMSYSERR_NOERROR;
}

int mixerClose(int hmx)
{
    if (hmx < HANDLE_BASE || hmx >= HANDLE_BASE + nopened || !opened[hmx - HANDLE_BASE])
        return MMSYSERR_INVALHANDLE;
    opened[hmx - HANDLE_BASE] = 0;
    return MMSYSERR_NOERROR;
}

int mixerGetLineInfoA(int hmxobj, MIXERLINE *pmxl, uint32_t fdwInfo)
{
    int rc = check_mixer(hmxobj, fdwInfo), i;
    if (rc)
        return rc;
    if ((fdwInfo & MIXER_QUERYMASK) != MIXER_GETLINEINFOF_COMPONENTTYPE)
        return MMSYSERR_NOTSUPPORTED;
    if (pmxl->cbStruct < sizeof(MIXERLINE))
        return MMSYSERR_INVALPARAM;
    for (i = 0; i < NLINES && lines[i].type != pmxl->dwComponentType; i++)
        ;
    if (i == NLINES)
        return MIXERR_INVALLINE;

    pmxl->dwDestination = i < NDESTS ? (uint32_t)i : SPEAKERS;
    pmxl->dwSource = i < NDESTS ? 0 : (uint32_t)(i - NDESTS);
    pmxl->dwLineID = line_id(i);
    pmxl->fdwLine = MIXERLINE_LINEF_ACTIVE | (i < NDESTS ? 0 : MIXERLINE_LINEF_SOURCE);
    pmxl->dwUser = 0;
    pmxl->cChannels = 1;
    pmxl->cConnections = i == SPEAKERS ? NLINES - NDESTS : 0;
    pmxl->cControls = lines[i].type == MIXERLINE_COMPONENTTYPE_SRC_ANALOG ? 1 : 2;
    copy_name(pmxl->szShortName, sizeof pmxl->szShortName, lines[i].shortName);
    copy_name(pmxl->szName, sizeof pmxl->szName, lines[i].name);
    pmxl->dwType = lines[i].type == MIXERLINE_COMPONENTTYPE_SRC_WAVEOUT ? MIXERLINE_TARGETTYPE_WAVEOUT
                 : lines[i].type == MIXERLINE_COMPONENTTYPE_DST_WAVEIN ? MIXERLINE_TARGETTYPE_WAVEIN
                 : MIXERLINE_TARGETTYPE_UNDEFINED;
    pmxl->dwDeviceID = 0;
    pmxl->wMid = 0;
    pmxl->wPid = 0;
    pmxl->vDriverVersion = 0;
    copy_name(pmxl->szPname, sizeof pmxl->szPname, CARD_NAME);
    return MMSYSERR_NOERROR;
}

int mixerGetLineControlsA(int hmxobj, MIXERLINECONTROLS *pmxlc, uint32_t fdwControls)
{
    int rc = check_mixer(hmxobj, fdwControls), i, c;
    MIXERCONTROL *mc;
    if (rc)
        return rc;
    if ((fdwControls & MIXER_QUERYMASK) != MIXER_GETLINECONTROLSF_ONEBYTYPE)
        return MMSYSERR_NOTSUPPORTED;
    if (pmxlc->cbStruct < sizeof(MIXERLINECONTROLS) || pmxlc->cbmxctrl < sizeof(MIXERCONTROL) || !pmxlc->pamxctrl)
        return MMSYSERR_INVALPARAM;
    for (i = 0; i < NLINES && line_id(i) != pmxlc->dwLineID; i++)
        ;
    if (i == NLINES)
        return MIXERR_INVALLINE;
    if (pmxlc->dwControl == MIXERCONTROL_CONTROLTYPE_VOLUME)
        c = 0;
    else if (pmxlc->dwControl == MIXERCONTROL_CONTROLTYPE_MUTE && lines[i].type != MIXERLINE_COMPONENTTYPE_SRC_ANALOG)
        c = 1;
    else
        return MIXERR_INVALCONTROL;

    mc = pmxlc->pamxctrl;
    memset(mc, 0, sizeof *mc);
    mc->cbStruct = sizeof *mc;
    mc->dwControlID = (uint32_t)(i * 2 + c);
    mc->dwControlType = pmxlc->dwControl;
    mc->fdwControl = MIXERCONTROL_CONTROLF_UNIFORM;
    copy_name(mc->szShortName, sizeof mc->szShortName, c == 0 ? "Volume" : "Mute");
    copy_name(mc->szName, sizeof mc->szName, c == 0 ? "Volume" : "Mute");
    mc->lMinimum = 0;
    mc->lMaximum = c == 0 ? 65535 : 1;
    return MMSYSERR_NOERROR;
}

/* Finds the stored value of the control that pmxcd names, or gives the error code. */
static int find_value(int hmxobj, MIXERCONTROLDETAILS *pmxcd, uint32_t fdwDetails, uint32_t **value)
{
    int rc = check_mixer(hmxobj, fdwDetails);
    if (rc)
        return rc;
    if ((fdwDetails & MIXER_QUERYMASK) != MIXER_GETCONTROLDETAILSF_VALUE)
        return MMSYSERR_NOTSUPPORTED;
    if (pmxcd->cbStruct < sizeof(MIXERCONTROLDETAILS) || pmxcd->cbDetails < sizeof(uint32_t) || !pmxcd->paDetails)
        return MMSYSERR_INVALPARAM;
    if (pmxcd->dwControlID >= (uint32_t)NLINES * 2)
        return MIXERR_INVALCONTROL;
    *value = &lines[pmxcd->dwControlID / 2].value[pmxcd->dwControlID % 2];
    return MMSYSERR_NOERROR;
}

int mixerGetControlDetailsA(int hmxobj, MIXERCONTROLDETAILS *pmxcd, uint32_t fdwDetails)
{
    uint32_t *value;
    int rc = find_value(hmxobj, pmxcd, fdwDetails, &value);
    if (rc)
        return rc;
    pmxcd->paDetails[0] = *value;
    return MMSYSERR_NOERROR;
}

int mixerSetControlDetails(int hmxobj, MIXERCONTROLDETAILS *pmxcd, uint32_t fdwDetails)
{
    uint32_t *value, v;
    int rc = find_value(hmxobj, pmxcd, fdwDetails, &value);
    if (rc)
        return rc;
    v = pmxcd->paDetails[0];
    if (pmxcd->dwControlID % 2 == 1)
        v = v != 0;
    else if (v > 65535)
        return MIXERR_INVALVALUE;
    *value = v;
    return MMSYSERR_NOERROR;
}
