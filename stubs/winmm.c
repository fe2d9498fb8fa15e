/* Stand-in for winmm.dll's sndPlaySoundA, for this machine has no sound device: an empty or null
   name stops playback; a RIFF WAVE file is "played" by naming it on standard error. Returns TRUE
   (1) on success, FALSE (0) when the file won't open or is no RIFF WAVE. */
#include <stdio.h>
#include <string.h>

int sndPlaySoundA(const char *lpszSoundName, unsigned uFlags)
{
    char head[12];
    FILE *file;
    int isWave;
    if (lpszSoundName == NULL || *lpszSoundName == '\0')
        return 1;
    file = fopen(lpszSoundName, "rb");
    if (file == NULL)
        return 0;
    isWave = fread(head, 1, 12, file) == 12 && !memcmp(head, "RIFF", 4) && !memcmp(head + 8, "WAVE", 4);
    fclose(file);
    if (isWave)
        fprintf(stderr, "sndPlaySound: %s (flags %#x)\n", lpszSoundName, uFlags);
    return isWave;
}
