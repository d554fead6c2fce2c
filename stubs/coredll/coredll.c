/* Stand-in for the Windows Mobile device's coredll.dll: only GetSystemPowerStatusEx, built as
   libcoredll.so beside FBTV.exe, where Mono finds it for "coredll.dll". It reports the battery
   percentage in FBTV_BATTERY and the AC line status (1 on external power) in FBTV_AC, and fails
   (returns 0) when FBTV_BATTERY is not set. */
#include <stdlib.h>
#include <string.h>

typedef struct {
    unsigned char ACLineStatus, BatteryFlag, BatteryLifePercent, Reserved1;
    unsigned int BatteryLifeTime, BatteryFullLifeTime;
    unsigned char Reserved2, BackupBatteryFlag, BackupBatteryLifePercent, Reserved3;
    unsigned int BackupBatteryLifeTime, BackupBatteryFullLifeTime;
} SYSTEM_POWER_STATUS_EX;

int GetSystemPowerStatusEx(SYSTEM_POWER_STATUS_EX *status, int update)
{
    const char *percent = getenv("FBTV_BATTERY"), *ac = getenv("FBTV_AC");
    (void)update;
    if (percent == NULL)
        return 0;
    memset(status, 0, sizeof *status);
    status->BatteryLifePercent = (unsigned char)atoi(percent);
    status->ACLineStatus = (unsigned char)(ac != NULL ? atoi(ac) : 0);
    return 1;
}
