/* Stand-in for SLock64.Dll, the 64-bit driver library of the SLock hardware dongle, as 002 LockClass
   calls it. There is no dongle here: the exports it shares with SLock.Dll answer as stubs/SLock does
   (no key, nothing registered, nothing decoded), and the others answer "no key" too. Built as
   libSLock64.Dll.so, which Mono loads for DllImport("SLock64.Dll") / Lib "SLock64.Dll" (Mono strips only a
   lower-case ".dll", so the file keeps ".Dll" in its name). */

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

/* logs in to the key with the account's login code: no key, so never (0 = False) */
int UserLoginByCode(const char *aCode)
{
    (void)aCode;
    return 0;
}

/* ends the key session: there is none (0 = False) */
int UserLoginOut(void)
{
    return 0;
}

void OpenModByID(int mid)
{
    (void)mid;
}

/* decodes a registration file on the key: no key, no file written, 0 */
int DeRegDat(const char *sourceFile, const char *destFile)
{
    (void)sourceFile; (void)destFile;
    return 0;
}

void SetLockNames(const char *names)
{
    (void)names;
}

void SetLockIds(const char *ids)
{
    (void)ids;
}

/* number of modules open on the key */
int CheckOpenIds(int kind)
{
    (void)kind;
    return 0;
}

/* licence error code of a module on the key; no key, no error to report */
int CheckLicError(const char *uid)
{
    (void)uid;
    return 0;
}
