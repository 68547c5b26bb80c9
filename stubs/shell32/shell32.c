/* Stand-in for the Windows shell's shell32.dll (SHChangeNotify only, the one member the code calls).
   SHChangeNotify tells Explorer that file associations or icons changed; there is no Explorer here,
   so there is nobody to notify and the call does nothing. Built as libshell32.so, which Mono loads for
   DllImport("shell32.dll"). */
void SHChangeNotify(int wEventId, unsigned int uFlags, const void *dwItem1, const void *dwItem2)
{
    (void)wEventId; (void)uFlags; (void)dwItem1; (void)dwItem2;
}
