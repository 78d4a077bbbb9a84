/* Stand-in for Windows' winmm.dll (MCI), built as libwinmm.so, which Mono loads for the
 * form's Declare of mciSendStringA. It runs the MCI string commands that the form sends:
 * open "PATH" alias NAME, play NAME, pause NAME, stop NAME and close NAME. The sound card is
 * not rebuilt: ffmpeg decodes the file, paced to real time by its arealtime filter, and
 * writes what plays to the WAV file that WINMM_OUT names, /tmp/winmm-out.wav by default. */
#include <signal.h>
#include <spawn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/wait.h>
#include <unistd.h>

#define MCIERR_UNRECOGNIZED_COMMAND 261
#define MCIERR_INVALID_DEVICE_NAME 263
#define MCIERR_OUT_OF_MEMORY 264
#define MCIERR_FILE_NOT_FOUND 275
#define MCIERR_DUPLICATE_ALIAS 289

extern char **environ;

static struct device {
    char alias[64];
    char path[4096];
    pid_t player; /* the ffmpeg that plays the file, 0 when nothing plays */
    int paused;
} devices[8];

/* Finds the device open under alias; the empty alias finds a free one. */
static struct device *find(const char *alias)
{
    for (size_t i = 0; i < sizeof devices / sizeof devices[0]; i++)
        if (strcmp(devices[i].alias, alias) == 0)
            return &devices[i];
    return NULL;
}

/* Ends the player and waits for it, so that its WAV file is complete. */
static void end_player(struct device *d)
{
    if (d->player > 0) {
        kill(d->player, SIGTERM);
        kill(d->player, SIGCONT);
        waitpid(d->player, NULL, 0);
    }
    d->player = 0;
    d->paused = 0;
}

static int play(struct device *d)
{
    if (d->player > 0 && waitpid(d->player, NULL, WNOHANG) != 0)
        d->player = 0; /* it played to the end */
    if (d->player > 0) {
        if (d->paused)
            kill(d->player, SIGCONT);
    } else {
        char *out = getenv("WINMM_OUT");
        char *argv[] = {"ffmpeg", "-nostdin", "-loglevel", "quiet", "-i", d->path, "-af", "arealtime=limit=0.2",
                        "-flush_packets", "1", "-y", out ? out : "/tmp/winmm-out.wav", NULL};
        if (posix_spawnp(&d->player, "ffmpeg", NULL, NULL, argv, environ) != 0)
            d->player = 0;
    }
    d->paused = 0;
    return 0;
}

int mciSendStringA(const char *command, char *returnString, unsigned returnLength, int callback)
{
    char verb[16], alias[64], path[4096];
    struct device *d;

    if (sscanf(command, "open \"%4095[^\"]\" alias %63s", path, alias) == 2) {
        if (access(path, R_OK) != 0)
            return MCIERR_FILE_NOT_FOUND;
        if (find(alias))
            return MCIERR_DUPLICATE_ALIAS;
        if (!(d = find("")))
            return MCIERR_OUT_OF_MEMORY;
        strcpy(d->alias, alias);
        strcpy(d->path, path);
        return 0;
    }
    if (sscanf(command, "%15s %63s", verb, alias) != 2 || (strcmp(verb, "play") && strcmp(verb, "pause")
            && strcmp(verb, "stop") && strcmp(verb, "close")))
        return MCIERR_UNRECOGNIZED_COMMAND;
    if (!(d = find(alias)))
        return MCIERR_INVALID_DEVICE_NAME;
    if (strcmp(verb, "play") == 0)
        return play(d);
    if (strcmp(verb, "pause") == 0) {
        if (d->player > 0 && !d->paused && kill(d->player, SIGSTOP) == 0)
            d->paused = 1;
    } else {
        end_player(d);
        if (strcmp(verb, "close") == 0)
            d->alias[0] = '\0';
    }
    return 0;
}
