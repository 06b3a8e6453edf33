/* Stand-in for Windows' shell32.dll: Shell_NotifyIconA, called by Quitte_prog to remove the tray icon.
   There is no Windows tray here, so nothing is removed and it answers FALSE.
   Built by stubs/setup.sh as libshell32.so, which Mono loads for Declare ... Lib "shell32". */
int Shell_NotifyIconA(int dwMessage, void *pnid)
{
    (void)dwMessage; (void)pnid;
    return 0;
}
