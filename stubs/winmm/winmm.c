/* Stand-in for winmm's PlaySound on Linux, a plain stand-in for the sound device: it takes the
 * wave image the program passes with SND_MEMORY and reports success (1), or 0 for anything that
 * is not a RIFF WAVE image. Mono reaches it through the <dllmap> of winmm in the program's
 * config. PlayedSounds tells how many images it has taken. */
#include <string.h>

static int played;

int PlaySound(const char *sound, void *module, unsigned int flags)
{
    (void)module;
    if (!(flags & 0x4) || !sound || memcmp(sound, "RIFF", 4) || memcmp(sound + 8, "WAVE", 4)) return 0;
    played++;
    return 1;
}

int PlayedSounds(void)
{
    return played;
}
