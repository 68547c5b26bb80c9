/* Stand-in for SLock.Dll, the driver library of the SLock hardware dongle (a USB key that holds the
   registered modules). There is no dongle here, so every call answers as the driver does when no key
   is plugged in: CheckDogExist gives 0 ("no key"), the module checks give 0 ("nothing to verify", never
   1 = "passed"), DeCode/XXXX decode nothing and leave the output string as the caller passed it.
   Built as libSLock.Dll.so, which Mono loads for Declare ... Lib "SLock.Dll" (Mono strips only a
   lower-case ".dll", so the file keeps ".Dll" in its name). Used by 073 CadLib, 075 ComponentProper,
   079 report; stubs/SLock64 builds the same answers, with the rest of its exports, for 002 LockClass. */

/* 1 when a key is plugged in, 0 when not */
int CheckDogExist(void)
{
    return 0;
}

/* module check by number (MID), or by id text with an open flag (both forms are called):
   0 = nothing to verify, 1 = passed, 2 = not passed */
int CheckValidRegInfo(const void *mid, int isOpenMod)
{
    (void)mid; (void)isOpenMod;
    return 0;
}

int CheckValidRegInfoNew(const char *uid, int isOpenId)
{
    (void)uid; (void)isOpenId;
    return 0;
}

/* opens the key's common module before a check; no key, nothing to open */
void OpenCommonMod(void)
{
}

/* decoding runs on the key; without one nothing is decoded and bText keeps the caller's value */
int DeCode(const char *aText, char **bText)
{
    (void)aText; (void)bText;
    return 0;
}

int XXXX(const char *aText, char **bText)
{
    (void)aText; (void)bText;
    return 0;
}
