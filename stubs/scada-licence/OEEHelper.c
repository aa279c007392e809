/*
 * Stand-in for OEEHelper.dll, the SCADA host's licence check (CheckValidLicense), which these
 * machines lack. A licence check's stand-in always refuses: CheckValidLicense returns FALSE, so
 * the licence library reports "no SCADA licence". Licensing.dll.config maps the DLL's entry
 * _CheckValidLicense@0 to this function; install.sh builds and installs the library.
 */
int CheckValidLicense(void)
{
    return 0;
}
